''' <summary>
''' Builds SQL Server command text for terminal rows in TB_TERMINAL and for lookups in the related
''' device, ECF and cash-register tables. No method here opens a connection or runs a command; each
''' one only returns the text to its caller. Caller text that ends up inside a quoted literal is
''' first passed through TrataAspas. The TB_TERMINAL region builds an upsert, a short insert, a
''' joined read, a guarded delete and single-column updates, all keyed by store code plus terminal
''' code. The Selecoes region builds read-only queries. The methods share no fields, so they can be
''' called in any order.
''' </summary>
Public Class ClassComando

    ''' <summary>
    ''' Doubles every single quote so a value can sit between quotes in a T-SQL literal, e.g. D'AGUA
    ''' becomes D''AGUA. Callers add the surrounding quotes themselves.
    ''' </summary>
    Private Shared Function TrataAspas(ByVal sValor As String) As String
        ' Nothing is returned as is rather than calling Replace on it. When a caller then
        ' concatenates it between quotes, VB treats Nothing as empty and the result is the empty
        ' literal ''.
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

#Region "TB_TERMINAL"
    ''' <summary>
    ''' Holds one TB_TERMINAL row in the form InsAtuTerminal expects. All columns are raw, unquoted
    ''' text except the coupon copy count. InsAtuTerminal does the quoting and NULL handling itself,
    ''' so callers must not pre-quote these fields.
    ''' </summary>
    Structure TB_TERMINAL
        Dim sCOD_TERMINAL As String
        Dim sCOD_LOJA As String
        Dim sDSC_TERMINAL As String
        Dim sFLG_TIPO_TERMINAL As String
        Dim sFLG_IDENTIFICACAO As String
        Dim sFLG_REDUCAO As String
        ''' <summary>
        ''' Device codes for the scale, drawer and check printer that are left empty are written as
        ''' SQL NULL, not as an empty string.
        ''' </summary>
        Dim sCOD_BALANCA As String
        Dim sCOD_GAVETA As String
        Dim sCOD_IMPRESSORA_CHEQUE As String
        Dim sIDE_PORTA As String
        ''' <summary>
        ''' This port type, like the B, G and C variants below, falls back to 'C' when empty instead
        ''' of NULL.
        ''' </summary>
        Dim sCOD_TIPO_PORTA As String
        Dim sFLG_ARQUIVO_TEXTO As String
        Dim sCOD_IMPRESSORA_FISCAL As String
        Dim sCOD_TIPO_PORTAB As String
        Dim sIDE_PORTA_BALANCA As String
        Dim sCOD_TIPO_PORTAG As String
        Dim sIDE_PORTA_GAVETA As String
        Dim sCOD_TIPO_PORTAC As String
        Dim sIDE_PORTA_CHEQUE As String
        Dim sNRO_SERIE As String
        Dim sNRO_MODELO As String
        ''' <summary>
        ''' Written unquoted through CStr. A structure whose count was never set contributes 0.
        ''' </summary>
        Dim iQTD_VIAS_CUPOM As Integer
    End Structure

    ''' <summary>
    ''' Returns one T-SQL batch that inserts the terminal when no row has the same COD_TERMINAL and
    ''' COD_LOJA, and otherwise overwrites every non-key column of that row. DTA_ULT_ALTERACAO is
    ''' set to GETDATE() in both branches. TB_TERMINAL is a Structure passed ByVal, so the rewriting
    ''' below changes only the local copy, and the caller's fields stay raw and reusable.
    ''' </summary>
    Public Shared Function InsAtuTerminal(ByVal strTerminal As TB_TERMINAL) As String
        Dim sSql As String

        ' Each text field is normalised in place. Nothing or empty becomes the bare keyword NULL;
        ' anything else becomes a quoted literal with its quotes doubled, e.g. A'1 becomes 'A''1'.
        ' After these blocks every field is pasted into the SQL unchanged, so none may be quoted a
        ' second time.
        If strTerminal.sCOD_BALANCA Is Nothing OrElse strTerminal.sCOD_BALANCA = String.Empty Then
            strTerminal.sCOD_BALANCA = "NULL"
        Else
            strTerminal.sCOD_BALANCA = "'" + TrataAspas(strTerminal.sCOD_BALANCA) + "'"
        End If
        If strTerminal.sCOD_GAVETA Is Nothing OrElse strTerminal.sCOD_GAVETA = String.Empty Then
            strTerminal.sCOD_GAVETA = "NULL"
        Else
            strTerminal.sCOD_GAVETA = "'" + TrataAspas(strTerminal.sCOD_GAVETA) + "'"
        End If
        If strTerminal.sCOD_IMPRESSORA_CHEQUE Is Nothing OrElse strTerminal.sCOD_IMPRESSORA_CHEQUE = String.Empty Then
            strTerminal.sCOD_IMPRESSORA_CHEQUE = "NULL"
        Else
            strTerminal.sCOD_IMPRESSORA_CHEQUE = "'" + TrataAspas(strTerminal.sCOD_IMPRESSORA_CHEQUE) + "'"
        End If

        If strTerminal.sCOD_IMPRESSORA_FISCAL Is Nothing OrElse strTerminal.sCOD_IMPRESSORA_FISCAL = String.Empty Then
            strTerminal.sCOD_IMPRESSORA_FISCAL = "NULL"
        Else
            strTerminal.sCOD_IMPRESSORA_FISCAL = "'" + TrataAspas(strTerminal.sCOD_IMPRESSORA_FISCAL) + "'"
        End If

        ' The key fields get the same treatment. Their converted values are reused both in the
        ' existence test and in the UPDATE's WHERE clause, as well as in the inserted values.
        If strTerminal.sCOD_LOJA Is Nothing OrElse strTerminal.sCOD_LOJA = String.Empty Then
            strTerminal.sCOD_LOJA = "NULL"
        Else
            strTerminal.sCOD_LOJA = "'" + TrataAspas(strTerminal.sCOD_LOJA) + "'"
        End If
        If strTerminal.sCOD_TERMINAL Is Nothing OrElse strTerminal.sCOD_TERMINAL = String.Empty Then
            strTerminal.sCOD_TERMINAL = "NULL"
        Else
            strTerminal.sCOD_TERMINAL = "'" + TrataAspas(strTerminal.sCOD_TERMINAL) + "'"
        End If
        ' Port types are the exception to the NULL rule: empty falls back to the literal 'C', and
        ' that value reaches both the insert and the update.
        If strTerminal.sCOD_TIPO_PORTA Is Nothing OrElse strTerminal.sCOD_TIPO_PORTA = String.Empty Then
            strTerminal.sCOD_TIPO_PORTA = "'C'"
        Else
            strTerminal.sCOD_TIPO_PORTA = "'" + TrataAspas(strTerminal.sCOD_TIPO_PORTA) + "'"
        End If
        If strTerminal.sCOD_TIPO_PORTAB Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAB = String.Empty Then
            strTerminal.sCOD_TIPO_PORTAB = "'C'"
        Else
            strTerminal.sCOD_TIPO_PORTAB = "'" + TrataAspas(strTerminal.sCOD_TIPO_PORTAB) + "'"
        End If
        If strTerminal.sCOD_TIPO_PORTAC Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAC = String.Empty Then
            strTerminal.sCOD_TIPO_PORTAC = "'C'"
        Else
            strTerminal.sCOD_TIPO_PORTAC = "'" + TrataAspas(strTerminal.sCOD_TIPO_PORTAC) + "'"
        End If
        If strTerminal.sCOD_TIPO_PORTAG Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAG = String.Empty Then
            strTerminal.sCOD_TIPO_PORTAG = "'C'"
        Else
            strTerminal.sCOD_TIPO_PORTAG = "'" + TrataAspas(strTerminal.sCOD_TIPO_PORTAG) + "'"
        End If
        If strTerminal.sDSC_TERMINAL Is Nothing OrElse strTerminal.sDSC_TERMINAL = String.Empty Then
            strTerminal.sDSC_TERMINAL = "NULL"
        Else
            strTerminal.sDSC_TERMINAL = "'" + TrataAspas(strTerminal.sDSC_TERMINAL) + "'"
        End If
        If strTerminal.sFLG_ARQUIVO_TEXTO Is Nothing OrElse strTerminal.sFLG_ARQUIVO_TEXTO = String.Empty Then
            strTerminal.sFLG_ARQUIVO_TEXTO = "NULL"
        Else
            strTerminal.sFLG_ARQUIVO_TEXTO = "'" + TrataAspas(strTerminal.sFLG_ARQUIVO_TEXTO) + "'"
        End If
        If strTerminal.sFLG_IDENTIFICACAO Is Nothing OrElse strTerminal.sFLG_IDENTIFICACAO = String.Empty Then
            strTerminal.sFLG_IDENTIFICACAO = "NULL"
        Else
            strTerminal.sFLG_IDENTIFICACAO = "'" + TrataAspas(strTerminal.sFLG_IDENTIFICACAO) + "'"
        End If
        If strTerminal.sFLG_REDUCAO Is Nothing OrElse strTerminal.sFLG_REDUCAO = String.Empty Then
            strTerminal.sFLG_REDUCAO = "NULL"
        Else
            strTerminal.sFLG_REDUCAO = "'" + TrataAspas(strTerminal.sFLG_REDUCAO) + "'"
        End If
        If strTerminal.sFLG_TIPO_TERMINAL Is Nothing OrElse strTerminal.sFLG_TIPO_TERMINAL = String.Empty Then
            strTerminal.sFLG_TIPO_TERMINAL = "NULL"
        Else
            strTerminal.sFLG_TIPO_TERMINAL = "'" + TrataAspas(strTerminal.sFLG_TIPO_TERMINAL) + "'"
        End If
        If strTerminal.sIDE_PORTA Is Nothing OrElse strTerminal.sIDE_PORTA = String.Empty Then
            strTerminal.sIDE_PORTA = "NULL"
        Else
            strTerminal.sIDE_PORTA = "'" + TrataAspas(strTerminal.sIDE_PORTA) + "'"
        End If
        If strTerminal.sIDE_PORTA_BALANCA Is Nothing OrElse strTerminal.sIDE_PORTA_BALANCA = String.Empty Then
            strTerminal.sIDE_PORTA_BALANCA = "NULL"
        Else
            strTerminal.sIDE_PORTA_BALANCA = "'" + TrataAspas(strTerminal.sIDE_PORTA_BALANCA) + "'"
        End If
        If strTerminal.sIDE_PORTA_CHEQUE Is Nothing OrElse strTerminal.sIDE_PORTA_CHEQUE = String.Empty Then
            strTerminal.sIDE_PORTA_CHEQUE = "NULL"
        Else
            strTerminal.sIDE_PORTA_CHEQUE = "'" + TrataAspas(strTerminal.sIDE_PORTA_CHEQUE) + "'"
        End If
        If strTerminal.sIDE_PORTA_GAVETA Is Nothing OrElse strTerminal.sIDE_PORTA_GAVETA = String.Empty Then
            strTerminal.sIDE_PORTA_GAVETA = "NULL"
        Else
            strTerminal.sIDE_PORTA_GAVETA = "'" + TrataAspas(strTerminal.sIDE_PORTA_GAVETA) + "'"
        End If
        If strTerminal.sNRO_MODELO Is Nothing OrElse strTerminal.sNRO_MODELO = String.Empty Then
            strTerminal.sNRO_MODELO = "NULL"
        Else
            strTerminal.sNRO_MODELO = "'" + TrataAspas(strTerminal.sNRO_MODELO) + "'"
        End If
        If strTerminal.sNRO_SERIE Is Nothing OrElse strTerminal.sNRO_SERIE = String.Empty Then
            strTerminal.sNRO_SERIE = "NULL"
        Else
            strTerminal.sNRO_SERIE = "'" + TrataAspas(strTerminal.sNRO_SERIE) + "'"
        End If
        ' The IF NOT EXISTS test and the UPDATE's WHERE both match on terminal plus store, so the
        ' two branches agree on which row already exists. The INSERT column list and its VALUES
        ' list follow the same order, which differs from the structure's field order. A new column
        ' must be added at matching positions in both lists and also to the SET list, or values
        ' land in the wrong columns.
        sSql = " IF NOT EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = " +
                strTerminal.sCOD_TERMINAL +
                " AND  COD_LOJA = " + strTerminal.sCOD_LOJA + ") " + vbCrLf +
                " BEGIN " + vbCrLf +
                " INSERT INTO TB_TERMINAL( " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_TERMINAL, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_LOJA, " + vbCrLf +
                vbTab + vbTab + vbTab + "DSC_TERMINAL, " + vbCrLf +
                vbTab + vbTab + vbTab + "FLG_TIPO_TERMINAL, " + vbCrLf +
                vbTab + vbTab + vbTab + "FLG_IDENTIFICACAO, " + vbCrLf +
                vbTab + vbTab + vbTab + "FLG_REDUCAO, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_BALANCA, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_GAVETA, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_IMPRESSORA_CHEQUE, " + vbCrLf +
                vbTab + vbTab + vbTab + "IDE_PORTA, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_TIPO_PORTA, " + vbCrLf +
                vbTab + vbTab + vbTab + "FLG_ARQUIVO_TEXTO, " + vbCrLf +
                vbTab + vbTab + vbTab + "QTD_VIAS_CUPOM, " + vbCrLf +
                vbTab + vbTab + vbTab + "DTA_ULT_ALTERACAO, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_IMPRESSORA_FISCAL, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAB, " + vbCrLf +
                vbTab + vbTab + vbTab + "IDE_PORTA_BALANCA, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAG, " + vbCrLf +
                vbTab + vbTab + vbTab + "IDE_PORTA_GAVETA, " + vbCrLf +
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAC, " + vbCrLf +
                vbTab + vbTab + vbTab + "NRO_MODELO, " + vbCrLf +
                vbTab + vbTab + vbTab + "NRO_SERIE, " + vbCrLf +
                vbTab + vbTab + vbTab + "IDE_PORTA_CHEQUE) " + vbCrLf +
                vbTab + vbTab + vbTab + "VALUES( " + vbCrLf & _
                strTerminal.sCOD_TERMINAL + ", " + vbCrLf & _
                strTerminal.sCOD_LOJA + ", " + vbCrLf & _
                strTerminal.sDSC_TERMINAL + ", " + vbCrLf & _
                strTerminal.sFLG_TIPO_TERMINAL + ", " + vbCrLf & _
                strTerminal.sFLG_IDENTIFICACAO + ", " + vbCrLf & _
                strTerminal.sFLG_REDUCAO + ", " + vbCrLf & _
                strTerminal.sCOD_BALANCA + ", " + vbCrLf & _
                strTerminal.sCOD_GAVETA + ", " + vbCrLf & _
                strTerminal.sCOD_IMPRESSORA_CHEQUE + ", " + vbCrLf & _
                strTerminal.sIDE_PORTA + ", " + vbCrLf & _
                strTerminal.sCOD_TIPO_PORTA + ", " + vbCrLf & _
                strTerminal.sFLG_ARQUIVO_TEXTO + ", " + vbCrLf & _
                CStr(strTerminal.iQTD_VIAS_CUPOM) + ", " + vbCrLf & _
                " GETDATE(), " + vbCrLf & _
                strTerminal.sCOD_IMPRESSORA_FISCAL + ", " + vbCrLf & _
                strTerminal.sCOD_TIPO_PORTAB + ", " + vbCrLf & _
                strTerminal.sIDE_PORTA_BALANCA + ", " + vbCrLf & _
                strTerminal.sCOD_TIPO_PORTAG + ", " + vbCrLf & _
                strTerminal.sIDE_PORTA_GAVETA + ", " + vbCrLf & _
                strTerminal.sCOD_TIPO_PORTAC + ", " + vbCrLf & _
                strTerminal.sNRO_MODELO + ", " + vbCrLf & _
                strTerminal.sNRO_SERIE + ", " + vbCrLf & _
                strTerminal.sIDE_PORTA_CHEQUE + ") " + vbCrLf & _
                " END " + vbCrLf + " ELSE " + vbCrLf + " BEGIN " + vbCrLf & _
                " UPDATE TB_TERMINAL SET " + vbCrLf & _
                vbTab + vbTab + vbTab + "DSC_TERMINAL = " + strTerminal.sDSC_TERMINAL + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "FLG_TIPO_TERMINAL = " + strTerminal.sFLG_TIPO_TERMINAL + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "FLG_IDENTIFICACAO = " + strTerminal.sFLG_IDENTIFICACAO + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "FLG_REDUCAO = " + strTerminal.sFLG_REDUCAO + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_BALANCA = " + strTerminal.sCOD_BALANCA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_GAVETA = " + strTerminal.sCOD_GAVETA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_IMPRESSORA_CHEQUE = " + strTerminal.sCOD_IMPRESSORA_CHEQUE + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "IDE_PORTA = " + strTerminal.sIDE_PORTA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_TIPO_PORTA = " + strTerminal.sCOD_TIPO_PORTA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "FLG_ARQUIVO_TEXTO = " + strTerminal.sFLG_ARQUIVO_TEXTO + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "QTD_VIAS_CUPOM = " + CStr(strTerminal.iQTD_VIAS_CUPOM) + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "DTA_ULT_ALTERACAO =  GETDATE(), " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_IMPRESSORA_FISCAL = " + strTerminal.sCOD_IMPRESSORA_FISCAL + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAB = " + strTerminal.sCOD_TIPO_PORTAB + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "IDE_PORTA_BALANCA = " + strTerminal.sIDE_PORTA_BALANCA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAG = " + strTerminal.sCOD_TIPO_PORTAG + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "IDE_PORTA_GAVETA = " + strTerminal.sIDE_PORTA_GAVETA + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_TIPO_PORTAC = " + strTerminal.sCOD_TIPO_PORTAC + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "NRO_MODELO = " + strTerminal.sNRO_MODELO + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "NRO_SERIE = " + strTerminal.sNRO_SERIE + ", " + vbCrLf & _
                vbTab + vbTab + vbTab + "IDE_PORTA_CHEQUE = " + strTerminal.sIDE_PORTA_CHEQUE + vbCrLf & _
                vbTab + vbTab + vbTab + "WHERE " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_TERMINAL = " + strTerminal.sCOD_TERMINAL + " AND " + vbCrLf & _
                vbTab + vbTab + vbTab + "COD_LOJA = " + strTerminal.sCOD_LOJA + " " + vbCrLf & _
                " END " + vbCrLf


        Return sSql

    End Function

    ''' <summary>
    ''' Short plain INSERT with seven columns and no existence check, so the caller must know that
    ''' this store and terminal pair is new. Unlike the structure overload, empty arguments become
    ''' the empty literal '' rather than NULL, and Nothing also ends up as ''. Columns not listed
    ''' take whatever the table supplies on insert.
    ''' </summary>
    Public Shared Function InsAtuTerminal(ByVal sCodLoja As String, ByVal sNroTerminal As String,
                                          ByVal sDscTerminal As String,
                                          ByVal sIdentificacao As String, ByVal sModelo As String,
                                          ByVal sSerie As String) As String
        Dim sSql As String
        sSql = " INSERT INTO TB_TERMINAL( " + vbCrLf & _
                " COD_TERMINAL, " + vbCrLf & _
                " COD_LOJA, " + vbCrLf & _
                " DSC_TERMINAL, " + vbCrLf & _
                " FLG_IDENTIFICACAO, " + vbCrLf & _
                " NRO_MODELO, " + vbCrLf & _
                " NRO_SERIE, " + vbCrLf & _
                " DTA_ULT_ALTERACAO ) " + vbCrLf & _
                " VALUES( " + vbCrLf & _
                "'" + TrataAspas(sNroTerminal) + "', " + vbCrLf & _
                "'" + TrataAspas(sCodLoja) + "', " + vbCrLf & _
                "'" + TrataAspas(sDscTerminal) + "', " + vbCrLf & _
                "'" + TrataAspas(sIdentificacao) + "', " + vbCrLf & _
                "'" + TrataAspas(sModelo) + "'," + vbCrLf & _
                "'" + TrataAspas(sSerie) + "', " + vbCrLf & _
                " GETDATE()) " + vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Reads the terminals of one store together with the descriptions of their scale, check
    ''' printer, fiscal printer and drawer. The LEFT OUTER JOINs keep a terminal even when a device
    ''' code is NULL or matches nothing; the description column is then NULL. Check and fiscal
    ''' printers are matched by code and store, while scale and drawer are matched by code alone. A
    ''' missing QTD_VIAS_CUPOM reads as 0 and a missing FLG_ARQUIVO_TEXTO reads as N.
    ''' </summary>
    Public Shared Function Terminal(ByVal sCodLoja As String, ByVal sCodTerminal As String) As String
        Dim sSql As String
        sSql = " SELECT " + vbCrLf & _
                " T.COD_TERMINAL, " + vbCrLf & _
                " T.COD_LOJA, " + vbCrLf & _
                " T.DSC_TERMINAL, " + vbCrLf & _
                " T.IDE_PORTA, " + vbCrLf & _
                " T.FLG_IDENTIFICACAO, " + vbCrLf & _
                " T.COD_IMPRESSORA_FISCAL, " + vbCrLf & _
                " T.COD_BALANCA, " + vbCrLf & _
                " T.IDE_PORTA_BALANCA, " + vbCrLf & _
                " T.COD_TIPO_PORTAB, " + vbCrLf & _
                " B.DSC_BALANCA, " + vbCrLf & _
                " T.COD_IMPRESSORA_CHEQUE, " + vbCrLf & _
                " T.IDE_PORTA_CHEQUE, " + vbCrLf & _
                " T.COD_TIPO_PORTAC, " + vbCrLf & _
                " IC.DSC_IMPRESSORAS_CHEQUE, " + vbCrLf & _
                " I.DSC_IMPRESSORAS_FISCAL, " + vbCrLf & _
                " T.COD_GAVETA, " + vbCrLf & _
                " T.IDE_PORTA_GAVETA, " + vbCrLf & _
                " T.COD_TIPO_PORTAG, " + vbCrLf & _
                " G.DSC_GAVETAS, " + vbCrLf & _
                " ISNULL(T.QTD_VIAS_CUPOM,0) AS QTD_VIAS_CUPOM, " + vbCrLf & _
                " ISNULL(T.FLG_ARQUIVO_TEXTO,'N') AS FLG_ARQUIVO_TEXTO, " + vbCrLf & _
                " T.NRO_SERIE, " + vbCrLf & _
                " T.NRO_MODELO, " + vbCrLf & _
                " T.FLG_TIPO_TERMINAL " + vbCrLf & _
                " FROM TB_TERMINAL T " + vbCrLf & _
                " LEFT OUTER JOIN TB_BALANCA B ON " + vbCrLf & _
                " B.COD_BALANCA = T.COD_BALANCA " + vbCrLf & _
                " LEFT OUTER JOIN TB_IMPRESSORAS_CHEQUE IC ON " + vbCrLf & _
                " IC.COD_IMPRESSORAS_CHEQUE = T.COD_IMPRESSORA_CHEQUE AND " + vbCrLf & _
                " IC.COD_LOJA = T.COD_LOJA " + vbCrLf & _
                " LEFT OUTER JOIN TB_IMPRESSORAS_FISCAL I ON " + vbCrLf & _
                " I.COD_IMPRESSORAS_FISCAL = T.COD_IMPRESSORA_FISCAL  AND " + vbCrLf & _
                " I.COD_LOJA = T.COD_LOJA " + vbCrLf & _
                " LEFT OUTER JOIN TB_GAVETAS G ON " + vbCrLf & _
                " G.COD_GAVETAS = T.COD_GAVETA " + vbCrLf & _
                " WHERE " + vbCrLf & _
                " T.COD_LOJA = '" + TrataAspas(sCodLoja) + "'  " + vbCrLf
        ' An empty code lists every terminal of the store. In VB, Nothing also compares equal to
        ' String.Empty, so Nothing lists every terminal too.
        If sCodTerminal <> String.Empty Then
            sSql += " AND T.COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf
        End If
        ' Sorts numerically, so terminal 2 comes before 10. Every COD_TERMINAL in the result must
        ' convert to INT, or SQL Server raises a conversion error when the query runs.
        sSql += " ORDER BY CONVERT(INT,COD_TERMINAL)" + vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Deletes the row for the given terminal and store. The IF EXISTS guard makes the batch do
    ''' nothing when the pair is absent. Note the argument order: terminal code first, then store
    ''' code.
    ''' </summary>
    Public Shared Function Deleta(ByVal sCodTerminal As String, ByVal sCodLoja As String) As String
        Dim sSql As String
        sSql = " IF EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = '" + TrataAspas(sCodTerminal) +
               "' AND  COD_LOJA = '" + TrataAspas(sCodLoja) + "') " + vbCrLf & _
               " BEGIN " + vbCrLf & _
               " " + vbTab + vbTab + "DELETE TB_TERMINAL " + vbCrLf & _
               " " + vbTab + vbTab + "WHERE " + vbCrLf & _
               " " + vbTab + vbTab + "COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " + vbCrLf & _
               " " + vbTab + vbTab + "COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf & _
               " END " + vbCrLf
        Return sSql

    End Function

    ''' <summary>
    ''' Changes only COD_GAVETA of an existing terminal and does nothing if the pair is absent. The
    ''' text NULL, in any letter case, is written as the SQL keyword and clears the drawer; any
    ''' other value is quoted. sCodGaveta must not be Nothing, because ToUpper is called on it.
    ''' </summary>
    Public Shared Function Gaveta(ByVal sCodTerminal As String, ByVal sCodLoja As String, ByVal sCodGaveta As String)
        Dim sSql As Object

        ' For example, null becomes NULL (drawer cleared) and 3 becomes '3'. An empty string is
        ' not treated as NULL here, unlike InsAtuTerminal; it becomes ''.
        If sCodGaveta.ToUpper <> "NULL" Then sCodGaveta = "'" + TrataAspas(sCodGaveta) + "'"

        sSql = " IF EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = '" + TrataAspas(sCodTerminal) +
                   "' AND  COD_LOJA = '" + TrataAspas(sCodLoja) + "') " + vbCrLf &
                   " BEGIN " + vbCrLf &
                   " " + vbTab + vbTab + "UPDATE TB_TERMINAL SET " + vbCrLf &
                   " " + vbTab + vbTab + "COD_GAVETA = " + sCodGaveta + " " + vbCrLf &
                   " " + vbTab + vbTab + "WHERE " + vbCrLf &
                   " " + vbTab + vbTab + "COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " + vbCrLf &
                   " " + vbTab + vbTab + "COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf &
                   " END " + vbCrLf
        Return sSql
    End Function

    ''' <summary>
    ''' Updates the fiscal printer code and FLG_ARQUIVO_TEXTO together in one statement, with the
    ''' same NULL keyword rule as Gaveta for the printer code. sArquivo is always quoted, so Nothing
    ''' or empty stores '' rather than NULL.
    ''' </summary>
    Public Shared Function ImpressoraFiscal(ByVal sCodTerminal As String, ByVal sCodLoja As String, ByVal sCodImpressora As String, ByVal sArquivo As String) As String
        Dim sSql As String

        If sCodImpressora.ToUpper <> "NULL" Then sCodImpressora = "'" + TrataAspas(sCodImpressora) + "'"

        sSql = " IF EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = '" + TrataAspas(sCodTerminal) +
               "' AND  COD_LOJA = '" + TrataAspas(sCodLoja) + "') " + vbCrLf &
               " BEGIN " + vbCrLf &
               " " + vbTab + "UPDATE TB_TERMINAL SET " + vbCrLf &
               " " + vbTab + vbTab + "COD_IMPRESSORA_FISCAL = " + sCodImpressora + ", " + vbCrLf &
               " " + vbTab + vbTab + "FLG_ARQUIVO_TEXTO = '" + TrataAspas(sArquivo) + "' " + vbCrLf &
               " " + vbTab + "WHERE " + vbCrLf &
               " " + vbTab + vbTab + "COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " + vbCrLf &
               " " + vbTab + vbTab + "COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf &
               " END " + vbCrLf
        Return sSql

    End Function

    ''' <summary>
    ''' Same guarded single-column pattern as Gaveta, applied to COD_IMPRESSORA_CHEQUE. NULL in any
    ''' case clears the column, and Nothing for sCodImpressora throws before any text is built.
    ''' </summary>
    Public Shared Function ImpressoraCheque(ByVal sCodTerminal As String, ByVal sCodLoja As String, ByVal sCodImpressora As String) As String
        Dim sSql As String

        If sCodImpressora.ToUpper <> "NULL" Then sCodImpressora = "'" + TrataAspas(sCodImpressora) + "'"

        sSql = " IF EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = '" + TrataAspas(sCodTerminal) +
               "' AND  COD_LOJA = '" + TrataAspas(sCodLoja) + "') " + vbCrLf &
               " BEGIN " + vbCrLf &
               " " + vbTab + vbTab + "UPDATE TB_TERMINAL SET " + vbCrLf &
               " " + vbTab + vbTab + "COD_IMPRESSORA_CHEQUE = " + sCodImpressora + " " + vbCrLf &
               " " + vbTab + vbTab + "WHERE " + vbCrLf &
               " " + vbTab + vbTab + "COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " + vbCrLf &
               " " + vbTab + vbTab + "COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf &
               " END " + vbCrLf
        Return sSql

    End Function

    ''' <summary>
    ''' Same guarded single-column pattern, applied to COD_BALANCA. Passing NULL detaches the scale,
    ''' and the Terminal query then returns a NULL DSC_BALANCA for that terminal.
    ''' </summary>
    Public Shared Function Balanca(ByVal sCodTerminal As String, ByVal sCodLoja As String, ByVal sCodBalanca As String) As String
        Dim sSql As String

        If sCodBalanca.ToUpper <> "NULL" Then sCodBalanca = "'" + TrataAspas(sCodBalanca) + "'"

        sSql = " IF EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL  WHERE  COD_TERMINAL = '" + TrataAspas(sCodTerminal) +
               "' AND  COD_LOJA = '" + TrataAspas(sCodLoja) + "') " + vbCrLf & _
               " BEGIN " + vbCrLf & _
               " " + vbTab + vbTab + "UPDATE TB_TERMINAL SET " + vbCrLf & _
               " " + vbTab + vbTab + "COD_BALANCA = " + sCodBalanca + " " + vbCrLf & _
               " " + vbTab + vbTab + "WHERE " + vbCrLf & _
               " " + vbTab + vbTab + "COD_LOJA = '" + TrataAspas(sCodLoja) + "' AND " + vbCrLf & _
               " " + vbTab + vbTab + "COD_TERMINAL = '" + TrataAspas(sCodTerminal) + "' " + vbCrLf & _
               " END " + vbCrLf
        Return sSql

    End Function

#End Region

#Region "Selecoes"

    ''' <summary>
    ''' Fetches one fiscal printer by store and printer code. If building the text throws, the Try
    ''' makes the method return an empty string instead, so callers should treat an empty result as
    ''' no query.
    ''' </summary>
    Public Shared Function SelecionaImpressoraFiscal(ByVal sLoja As String, ByVal sImpressora As String) As String
        Dim sSql As String

        Try
            sSql = "SELECT COD_IMPRESSORAS_FISCAL," & vbCrLf & _
                   "     DSC_IMPRESSORAS_FISCAL," & vbCrLf & _
                   "     DSC_COMPLEMENTO," & vbCrLf & _
                   "     DSC_AUXILIAR," & vbCrLf & _
                   "     COD_LOJA," & vbCrLf & _
                   "     DTA_ULT_ALTERACAO FROM TB_IMPRESSORAS_FISCAL" & vbCrLf & _
                   "  WHERE COD_LOJA='" + TrataAspas(sLoja) + "' " & vbCrLf & _
                   "     AND COD_IMPRESSORAS_FISCAL='" + TrataAspas(sImpressora) + "'" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql
    End Function

    ''' <summary>
    ''' Lists check printers ordered by description. An empty or Nothing store code drops the WHERE
    ''' clause and lists the printers of every store.
    ''' </summary>
    Public Shared Function SelecionaCheque(ByVal sCodLoja As String) As String
        Dim sSql As String

        sSql = " SELECT  COD_IMPRESSORAS_CHEQUE, " + _
               " DSC_IMPRESSORAS_CHEQUE " + _
               " FROM TB_IMPRESSORAS_CHEQUE "
        If sCodLoja <> String.Empty Then
            sSql = sSql + " WHERE  COD_LOJA = '" + TrataAspas(sCodLoja) + "' "
        End If
        sSql = sSql + " ORDER BY DSC_IMPRESSORAS_CHEQUE"

        Return sSql

    End Function

    ''' <summary>
    ''' Drawers are never filtered by store, which is consistent with the Terminal query joining
    ''' TB_GAVETAS by code alone.
    ''' </summary>
    Public Shared Function SelecionaGaveta() As String
        Dim sSql As String

        sSql = " SELECT  COD_GAVETAS, " + _
               " DSC_GAVETAS " + _
               " FROM TB_GAVETAS " + _
               " ORDER BY DSC_GAVETAS"

        Return sSql
    End Function

    ''' <summary>
    ''' Uses the same store-filter rule as SelecionaCheque and also returns FLG_PADRAO and
    ''' DSC_AUXILIAR, ordered by description.
    ''' </summary>
    Public Shared Function SelecionaBalanca(ByVal sCodLoja As String) As String
        Dim sSql As String

        sSql = "SELECT COD_BALANCA, DSC_BALANCA, FLG_PADRAO, DSC_AUXILIAR FROM TB_BALANCA "
        If sCodLoja <> String.Empty Then
            sSql = sSql + "WHERE COD_LOJA = '" + TrataAspas(sCodLoja) + "' "
        End If

        sSql = sSql + " ORDER BY DSC_BALANCA"

        Return sSql
    End Function

    ''' <summary>
    ''' Builds the COO_FINAL lookup for one store, terminal and ECF date. sData is parsed with
    ''' CDate, which follows the current culture, and is then formatted by DToS before the equality
    ''' comparison with DTA_ECF. Text that CDate cannot read throws inside the Try, and the method
    ''' then returns an empty string.
    ''' </summary>
    Public Shared Function SelecionaCooFinal(ByVal sLoja As String, ByVal sData As String, sTerminal As String) As String
        Dim sSql As String
        Dim oData As New Auxiliares.Data

        Try

            sSql = " SELECT COO_FINAL FROM TB_ECF" + vbCrLf &
                "  WHERE COD_LOJA='" + TrataAspas(sLoja) + "' " +
                "    AND NRO_TERMINAL='" + TrataAspas(sTerminal) + "' " +
                "    AND DTA_ECF='" + oData.DToS(CDate(sData)) + "'" + vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql
    End Function

    ''' <summary>
    ''' Gets the user of the most recently opened cash record for the terminal by ordering on
    ''' DTA_ABERTURA descending and taking TOP 1. The filter uses only the terminal code, not the
    ''' store.
    ''' </summary>
    Public Shared Function SelecionaCaixa(ByVal sTerminal As String) As String
        Dim sSql As String

        Try
            sSql = "SELECT TOP 1 COD_USUARIO_SISTEMA " +
                    " FROM TB_DADOS_CAIXA where COD_TERMINAL ='" + TrataAspas(sTerminal) + "'" & vbCrLf &
                    "  ORDER BY DTA_ABERTURA DESC"
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql
    End Function

    ''' <summary>
    ''' Lists a store's ECF rows for a single day. Style 112 turns DTA_ECF into eight-digit year,
    ''' month, day text, so sDtFatat must use that same form. Because the time part is dropped, any
    ''' time on that day matches. The result is an Object holding a String.
    ''' </summary>
    Public Shared Function ECF(ByVal sCodloja As String, ByVal sDtFatat As String) As Object
        Dim sSql As Object

        sSql = " SELECT " & vbCrLf &
                " DTA_ECF, " & vbCrLf &
                " NRO_TERMINAL, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " DTA_REDUCAO, " & vbCrLf &
                " NRO_SERIE " & vbCrLf &
                " FROM TB_ECF " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_LOJA = '" + TrataAspas(sCodloja) + "' AND  " & vbCrLf &
                " CONVERT(VARCHAR,DTA_ECF ,112) = '" + TrataAspas(sDtFatat) + "' " & vbCrLf &
                " ORDER BY DTA_ECF " & vbCrLf


        Return sSql

    End Function

    ''' <summary>
    ''' Returns at most one ECF row whose day falls between sDtInicio and sDtFinal inclusive, with
    ''' both bounds in the style 112 form. Text comparison works here because year, month and day
    ''' appear in that order with fixed widths, so string order equals date order.
    ''' </summary>
    Public Shared Function ECFReduz(ByVal sCodloja As String, ByVal sDtInicio As String,
                                    ByVal sDtFinal As String, sSerie As String) As Object
        Dim sSql As Object

        sSql = " SELECT TOP 1 " & vbCrLf &
                " DTA_ECF, " & vbCrLf &
                " NRO_TERMINAL, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " DTA_REDUCAO, " & vbCrLf &
                " NRO_SERIE " & vbCrLf &
                " FROM TB_ECF " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_LOJA = '" + TrataAspas(sCodloja) + "' AND  " & vbCrLf &
                " CONVERT(VARCHAR,DTA_ECF ,112) >= '" + TrataAspas(sDtInicio) + "' AND" & vbCrLf &
                " CONVERT(VARCHAR,DTA_ECF ,112) <= '" + TrataAspas(sDtFinal) + "'" & vbCrLf
        ' An empty or Nothing serial skips this filter, so the row may come from any ECF of the
        ' store within the range.
        If sSerie <> String.Empty Then
            sSql &= " AND NRO_SERIE = '" + TrataAspas(sSerie) + "' " & vbCrLf
        End If


        Return sSql

    End Function
#End Region


End Class
