' Builds one T-SQL batch that stores a note record in TB_NOTA, without running it: if a row
' already matches the five key columns it is updated, otherwise a new row is inserted. The single
' method first rewrites each text field of the passed TB_NOTA into a finished SQL literal. It then
' splices those literals and the numeric fields into the batch text and returns it. Running the
' returned string against SQL Server is left to the caller, and an empty return means the batch
' could not be built.
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms

Partial Public Class ClassCommand   

    ''' <summary>
    ''' Takes the note record and returns the complete upsert batch as text; no connection is opened
    ''' here, and the only server-side value is GETDATE(). The fields of strNota are overwritten
    ''' with their quoted forms, for example 123 becomes '123'. If TB_NOTA is a reference type, the
    ''' caller's object is left holding SQL literals, so passing the same object in twice would
    ''' quote text that is already quoted. If it is a structure, ByVal gives this method its own
    ''' copy.
    ''' </summary>
    Public Shared Function InsertNota(ByVal strNota As VALNEVIK.ClassEstrutura.TB_NOTA) As String
        ' Any exception raised while preparing fields or concatenating the batch ends in the
        ' Catch, which returns String.Empty instead of propagating. Callers must therefore test
        ' for an empty result before executing it.
        Try
            ' The five key columns are always quoted and never turned into NULL, because they
            ' appear in the EXISTS test, the UPDATE's WHERE and the INSERT values. Doubling each
            ' single quote keeps the value inside one T-SQL string literal: a'b becomes 'a''b'. An
            ' empty or missing key ends up as '' and so is compared and stored as an empty string.
            strNota.sCOD_LOJA = "'" & Replace(strNota.sCOD_LOJA, "'", "''") & "'"
            strNota.sCOD_RELACIONA = "'" & Replace(strNota.sCOD_RELACIONA, "'", "''") & "'"
            ' DTA_HRA_NOTA takes part in the key match as quoted text. Its format is exactly what
            ' the caller put in the field, and SQL Server decides whether that text equals the
            ' stored value.
            strNota.sDTA_HRA_NOTA = "'" & Replace(strNota.sDTA_HRA_NOTA, "'", "''") & "'"
            strNota.sNRO_CNPJ = "'" & Replace(strNota.sNRO_CNPJ, "'", "''") & "'"
            ' NRO_NOTA is also compared as text inside the batch, so SQL Server applies the
            ' column's own type and collation when deciding whether an existing row matches.
            strNota.sNRO_NOTA = "'" & Replace(strNota.sNRO_NOTA, "'", "''") & "'"

            ' Each remaining text field follows one pattern. Nothing or an empty string becomes
            ' the bare keyword NULL, and any other value is wrapped in single quotes with inner
            ' quotes doubled. An empty COD_FRETE therefore writes NULL, while x writes 'x'.
            If strNota.sCOD_FRETE Is Nothing OrElse strNota.sCOD_FRETE = String.Empty Then
                ' NULL is left unquoted so the column receives a real null; quoting it would store
                ' the four letters as text.
                strNota.sCOD_FRETE = "NULL"
            Else
                strNota.sCOD_FRETE = "'" & Replace(strNota.sCOD_FRETE, "'", "''") & "'"
            End If

            ' Only Nothing and the empty string count as empty: a value made of one space is not
            ' empty and is stored as ' '.
            If strNota.sCOD_MAQ Is Nothing OrElse strNota.sCOD_MAQ = String.Empty Then
                strNota.sCOD_MAQ = "NULL"
            Else
                strNota.sCOD_MAQ = "'" & Replace(strNota.sCOD_MAQ, "'", "''") & "'"
            End If

            ' COD_USUARIO_SISTEMA is written in both the UPDATE and the INSERT. An empty value
            ' therefore sets it to NULL on an existing row instead of keeping the previous user
            ' code.
            If strNota.sCOD_USUARIO_SISTEMA Is Nothing OrElse strNota.sCOD_USUARIO_SISTEMA = String.Empty Then
                strNota.sCOD_USUARIO_SISTEMA = "NULL"
            Else
                strNota.sCOD_USUARIO_SISTEMA = "'" & Replace(strNota.sCOD_USUARIO_SISTEMA, "'", "''") & "'"
            End If

            ' Every optional column also appears in the UPDATE SET list. Leaving a field empty on
            ' a note that already exists overwrites the stored value with NULL, so the batch never
            ' keeps an old value for it.
            If strNota.sDSC_ADICIONAL Is Nothing OrElse strNota.sDSC_ADICIONAL = String.Empty Then
                strNota.sDSC_ADICIONAL = "NULL"
            Else
                strNota.sDSC_ADICIONAL = "'" & Replace(strNota.sDSC_ADICIONAL, "'", "''") & "'"
            End If

            If strNota.sDSC_BAIRRO Is Nothing OrElse strNota.sDSC_BAIRRO = String.Empty Then
                strNota.sDSC_BAIRRO = "NULL"
            Else
                strNota.sDSC_BAIRRO = "'" & Replace(strNota.sDSC_BAIRRO, "'", "''") & "'"
            End If

            ' The fields ending in _TRANS, here and further below, each apply the rule on their
            ' own. A partly filled set produces a row in which only the empty ones are NULL.
            If strNota.sDSC_COMPLEMENTO_TRANS Is Nothing OrElse strNota.sDSC_COMPLEMENTO_TRANS = String.Empty Then
                strNota.sDSC_COMPLEMENTO_TRANS = "NULL"
            Else
                strNota.sDSC_COMPLEMENTO_TRANS = "'" & Replace(strNota.sDSC_COMPLEMENTO_TRANS, "'", "''") & "'"
            End If

            If strNota.sDSC_ENDERECO_TRANS Is Nothing OrElse strNota.sDSC_ENDERECO_TRANS = String.Empty Then
                strNota.sDSC_ENDERECO_TRANS = "NULL"
            Else
                strNota.sDSC_ENDERECO_TRANS = "'" & Replace(strNota.sDSC_ENDERECO_TRANS, "'", "''") & "'"
            End If

            If strNota.sDSC_FANTASIA_TRANS Is Nothing OrElse strNota.sDSC_FANTASIA_TRANS = String.Empty Then
                strNota.sDSC_FANTASIA_TRANS = "NULL"
            Else
                strNota.sDSC_FANTASIA_TRANS = "'" & Replace(strNota.sDSC_FANTASIA_TRANS, "'", "''") & "'"
            End If

            If strNota.sDSC_INSCRICAO_TRANS Is Nothing OrElse strNota.sDSC_INSCRICAO_TRANS = String.Empty Then
                strNota.sDSC_INSCRICAO_TRANS = "NULL"
            Else
                strNota.sDSC_INSCRICAO_TRANS = "'" & Replace(strNota.sDSC_INSCRICAO_TRANS, "'", "''") & "'"
            End If

            If strNota.sDSC_MARCA_TRANS Is Nothing OrElse strNota.sDSC_MARCA_TRANS = String.Empty Then
                strNota.sDSC_MARCA_TRANS = "NULL"
            Else
                strNota.sDSC_MARCA_TRANS = "'" & Replace(strNota.sDSC_MARCA_TRANS, "'", "''") & "'"
            End If

            If strNota.sDSC_MUNICIPIO_TRANS Is Nothing OrElse strNota.sDSC_MUNICIPIO_TRANS = String.Empty Then
                strNota.sDSC_MUNICIPIO_TRANS = "NULL"
            Else
                strNota.sDSC_MUNICIPIO_TRANS = "'" & Replace(strNota.sDSC_MUNICIPIO_TRANS, "'", "''") & "'"
            End If

            ' Dates are sent as quoted text, not as typed date values, so their format is up to
            ' the caller. Only Nothing or an empty string yields NULL.
            If strNota.sDTA_EMISSAO Is Nothing OrElse strNota.sDTA_EMISSAO = String.Empty Then
                strNota.sDTA_EMISSAO = "NULL"
            Else
                strNota.sDTA_EMISSAO = "'" & Replace(strNota.sDTA_EMISSAO, "'", "''") & "'"
            End If

            If strNota.sDTA_VENCIMENTO Is Nothing OrElse strNota.sDTA_VENCIMENTO = String.Empty Then
                strNota.sDTA_VENCIMENTO = "NULL"
            Else
                strNota.sDTA_VENCIMENTO = "'" & Replace(strNota.sDTA_VENCIMENTO, "'", "''") & "'"
            End If

            ' Flags are handled as text like the rest. A flag of 0 is not empty and is stored as
            ' '0', not NULL.
            If strNota.sFLAG_RELACIONA Is Nothing OrElse strNota.sFLAG_RELACIONA = String.Empty Then
                strNota.sFLAG_RELACIONA = "NULL"
            Else
                strNota.sFLAG_RELACIONA = "'" & Replace(strNota.sFLAG_RELACIONA, "'", "''") & "'"
            End If

            If strNota.sFLAG_OPERACAO Is Nothing OrElse strNota.sFLAG_OPERACAO = String.Empty Then
                strNota.sFLAG_OPERACAO = "NULL"
            Else
                strNota.sFLAG_OPERACAO = "'" & Replace(strNota.sFLAG_OPERACAO, "'", "''") & "'"
            End If

            ' FLAG_SITUACAO is listed before FLAG_RELACIONA in the SQL but prepared after it. The
            ' order of these blocks does not matter, because each one reads and writes only its
            ' own field.
            If strNota.sFLAG_SITUACAO Is Nothing OrElse strNota.sFLAG_SITUACAO = String.Empty Then
                strNota.sFLAG_SITUACAO = "NULL"
            Else
                strNota.sFLAG_SITUACAO = "'" & Replace(strNota.sFLAG_SITUACAO, "'", "''") & "'"
            End If

            If strNota.sKEY_ELETRONICA Is Nothing OrElse strNota.sKEY_ELETRONICA = String.Empty Then
                strNota.sKEY_ELETRONICA = "NULL"
            Else
                strNota.sKEY_ELETRONICA = "'" & Replace(strNota.sKEY_ELETRONICA, "'", "''") & "'"
            End If

            ' KEY_ELETRONICA above and KEY_VALIDACAO here are optional in this method. Nothing or
            ' empty stores NULL, and on an existing note that clears the earlier value.
            If strNota.sKEY_VALIDACAO Is Nothing OrElse strNota.sKEY_VALIDACAO = String.Empty Then
                strNota.sKEY_VALIDACAO = "NULL"
            Else
                strNota.sKEY_VALIDACAO = "'" & Replace(strNota.sKEY_VALIDACAO, "'", "''") & "'"
            End If

            ' Code-like fields such as this one are sent as quoted text exactly as given, for
            ' example 01000 as '01000'; any conversion to the column type is left to the server.
            If strNota.sNRO_CEP Is Nothing OrElse strNota.sNRO_CEP = String.Empty Then
                strNota.sNRO_CEP = "NULL"
            Else
                strNota.sNRO_CEP = "'" & Replace(strNota.sNRO_CEP, "'", "''") & "'"
            End If

            If strNota.sNRO_CFOP Is Nothing OrElse strNota.sNRO_CFOP = String.Empty Then
                strNota.sNRO_CFOP = "NULL"
            Else
                strNota.sNRO_CFOP = "'" & Replace(strNota.sNRO_CFOP, "'", "''") & "'"
            End If

            If strNota.sNRO_CNPJ_TRANS Is Nothing OrElse strNota.sNRO_CNPJ_TRANS = String.Empty Then
                strNota.sNRO_CNPJ_TRANS = "NULL"
            Else
                strNota.sNRO_CNPJ_TRANS = "'" & Replace(strNota.sNRO_CNPJ_TRANS, "'", "''") & "'"
            End If

            If strNota.sNRO_FONE_TRANS Is Nothing OrElse strNota.sNRO_FONE_TRANS = String.Empty Then
                strNota.sNRO_FONE_TRANS = "NULL"
            Else
                strNota.sNRO_FONE_TRANS = "'" & Replace(strNota.sNRO_FONE_TRANS, "'", "''") & "'"
            End If

            ' NRO_MODELO, NRO_SERIE and NRO_SSERIE are also quoted text rather than numbers, so a
            ' value of 1 is sent as '1'.
            If strNota.sNRO_MODELO Is Nothing OrElse strNota.sNRO_MODELO = String.Empty Then
                strNota.sNRO_MODELO = "NULL"
            Else
                strNota.sNRO_MODELO = "'" & Replace(strNota.sNRO_MODELO, "'", "''") & "'"
            End If

            If strNota.sNRO_SERIE Is Nothing OrElse strNota.sNRO_SERIE = String.Empty Then
                strNota.sNRO_SERIE = "NULL"
            Else
                strNota.sNRO_SERIE = "'" & Replace(strNota.sNRO_SERIE, "'", "''") & "'"
            End If

            If strNota.sNRO_SSERIE Is Nothing OrElse strNota.sNRO_SSERIE = String.Empty Then
                strNota.sNRO_SSERIE = "NULL"
            Else
                strNota.sNRO_SSERIE = "'" & Replace(strNota.sNRO_SSERIE, "'", "''") & "'"
            End If

            If strNota.sNRO_TRANS Is Nothing OrElse strNota.sNRO_TRANS = String.Empty Then
                strNota.sNRO_TRANS = "NULL"
            Else
                strNota.sNRO_TRANS = "'" & Replace(strNota.sNRO_TRANS, "'", "''") & "'"
            End If

            ' PLC_VEICULO is copied exactly as given, so whatever spacing or letter case the
            ' caller used is what reaches the table.
            If strNota.sPLC_VEICULO Is Nothing OrElse strNota.sPLC_VEICULO = String.Empty Then
                strNota.sPLC_VEICULO = "NULL"
            Else
                strNota.sPLC_VEICULO = "'" & Replace(strNota.sPLC_VEICULO, "'", "''") & "'"
            End If

            ' The three UF fields each get their own null rule. An empty UF_ENDERECO next to a
            ' filled UF_NOTA writes NULL only for the former.
            If strNota.sUF_ENDERECO Is Nothing OrElse strNota.sUF_ENDERECO = String.Empty Then
                strNota.sUF_ENDERECO = "NULL"
            Else
                strNota.sUF_ENDERECO = "'" & Replace(strNota.sUF_ENDERECO, "'", "''") & "'"
            End If

            If strNota.sUF_NOTA Is Nothing OrElse strNota.sUF_NOTA = String.Empty Then
                strNota.sUF_NOTA = "NULL"
            Else
                strNota.sUF_NOTA = "'" & Replace(strNota.sUF_NOTA, "'", "''") & "'"
            End If

            ' UF_TRANS is the last text field prepared. From here on, each string field used below
            ' holds either NULL or a quoted literal, and the builder relies on that because it
            ' concatenates them with no further checks.
            If strNota.sUF_TRANS Is Nothing OrElse strNota.sUF_TRANS = String.Empty Then
                strNota.sUF_TRANS = "NULL"
            Else
                strNota.sUF_TRANS = "'" & Replace(strNota.sUF_TRANS, "'", "''") & "'"
            End If

            ' Builds a single IF EXISTS … UPDATE … ELSE INSERT batch. The EXISTS test and the
            ' UPDATE's WHERE use the same five key columns (NRO_NOTA, NRO_CNPJ, COD_LOJA,
            ' DTA_HRA_NOTA, COD_RELACIONA) and must stay identical, or the update could target
            ' rows other than the ones tested. The existence check reads with NOLOCK, so it can
            ' see uncommitted rows. On both paths NRO_PERIODO is written as 0 and
            ' DTA_ULT_ALTERACAO as the server's GETDATE().
            Dim sSQL As String = " IF EXISTS(SELECT NRO_NOTA FROM TB_NOTA (NOLOCK) " & vbCrLf & _
                           "                           WHERE " & vbCrLf & _
                           "                           NRO_NOTA=" & strNota.sNRO_NOTA & " AND " & _
                           "                           NRO_CNPJ=" & strNota.sNRO_CNPJ & " AND " & vbCrLf & _
                           "                           COD_LOJA=" & strNota.sCOD_LOJA & " AND " & vbCrLf & _
                           "                           DTA_HRA_NOTA=" & strNota.sDTA_HRA_NOTA & " AND " & vbCrLf & _
                           "                           COD_RELACIONA=" & strNota.sCOD_RELACIONA & ")" & vbCrLf & _
                           "  BEGIN" & vbCrLf & _
                           "     UPDATE TB_NOTA SET " & vbCrLf & _
                           "        COD_FRETE=" & strNota.sCOD_FRETE & "," & vbCrLf & _
                           "        COD_MAQ=" & strNota.sCOD_MAQ & "," & vbCrLf & _
                           "        DSC_ADICIONAL=" & strNota.sDSC_ADICIONAL & "," & vbCrLf & _
                           "        DSC_BAIRRO=" & strNota.sDSC_BAIRRO & "," & vbCrLf & _
                           "        DSC_COMPLEMENTO_TRANS=" & strNota.sDSC_COMPLEMENTO_TRANS & "," & vbCrLf & _
                           "        DSC_ENDERECO_TRANS=" & strNota.sDSC_ENDERECO_TRANS & "," & vbCrLf & _
                           "        DSC_FANTASIA_TRANS=" & strNota.sDSC_FANTASIA_TRANS & "," & vbCrLf & _
                           "        DSC_INSCRICAO_TRANS=" & strNota.sDSC_INSCRICAO_TRANS & "," & vbCrLf & _
                           "        DSC_MARCA_TRANS=" & strNota.sDSC_MARCA_TRANS & "," & vbCrLf & _
                           "        DSC_MUNICIPIO_TRANS=" & strNota.sDSC_MUNICIPIO_TRANS & "," & vbCrLf & _
                           "        DTA_EMISSAO=" & strNota.sDTA_EMISSAO & "," & vbCrLf & _
                           "        DTA_VENCIMENTO=" & strNota.sDTA_VENCIMENTO & "," & vbCrLf & _
                           "        FLAG_SITUACAO=" & strNota.sFLAG_SITUACAO & "," & vbCrLf & _
                           "        FLAG_RELACIONA=" & strNota.sFLAG_RELACIONA & "," & vbCrLf & _
                           "        FLAG_OPERACAO=" & strNota.sFLAG_OPERACAO & "," & vbCrLf & _
                           "        IDE_PEDIDO=" & strNota.iIDE_PEDIDO & "," & vbCrLf & _
                           "        KEY_ELETRONICA=" & strNota.sKEY_ELETRONICA & "," & vbCrLf & _
                           "        KEY_VALIDACAO=" & strNota.sKEY_VALIDACAO & "," & vbCrLf & _
                           "        NRO_CEP=" & strNota.sNRO_CEP & "," & vbCrLf & _
                           "        NRO_CFOP=" & strNota.sNRO_CFOP & "," & vbCrLf & _
                           "        NRO_CNPJ_TRANS=" & strNota.sNRO_CNPJ_TRANS & "," & vbCrLf & _
                           "        NRO_FONE_TRANS=" & strNota.sNRO_FONE_TRANS & "," & vbCrLf & _
                           "        NRO_MODELO=" & strNota.sNRO_MODELO & "," & vbCrLf & _
                           "        NRO_PERIODO= 0 ," & vbCrLf & _
                           "        NRO_SERIE=" & strNota.sNRO_SERIE & "," & vbCrLf & _
                           "        NRO_SSERIE=" & strNota.sNRO_SSERIE & "," & vbCrLf & _
                           "        NRO_TRANS=" & strNota.sNRO_TRANS & "," & vbCrLf & _
                           "        PLC_VEICULO=" & strNota.sPLC_VEICULO & "," & vbCrLf & _
                           "        QTA_PRODUTO=" & strNota.dQTA_PRODUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        QTA_ITENS=" & strNota.dQTA_ITENS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        QTA_PARCELA=" & strNota.iQTA_PARCELA & "," & vbCrLf & _
                           "        QTA_TRANS=" & strNota.dQTA_TRANS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        QTA_PESO_LIQUIDO=" & strNota.dQTA_PESO_LIQUIDO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        QTA_PESO_BRUTO=" & strNota.dQTA_PESO_BRUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        UF_NOTA=" & strNota.sUF_NOTA & "," & vbCrLf & _
                           "        UF_TRANS= " & strNota.sUF_TRANS & "," & vbCrLf & _
                           "        UF_ENDERECO=" & strNota.sUF_ENDERECO & "," & vbCrLf & _
                           "        VLR_BASE=" & strNota.dVLR_BASE.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_BASE_RETIDA=" & strNota.dVLR_BASE_RETIDA.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_BRUTO=" & strNota.dVLR_BRUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_DESCONTO=" & strNota.dVLR_DESCONTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_DESPESAS=" & strNota.dVLR_DESPESAS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_FRETE=" & strNota.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_FRETE_TRANS=" & strNota.dVLR_FRETE_TRANS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_LIQUIDO=" & strNota.dVLR_LIQUIDO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_ICMS=" & strNota.dVLR_ICMS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_ISENTO=" & strNota.dVLR_ISENTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_NOTA=" & strNota.dVLR_NOTA.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_OUTROS=" & strNota.dVLR_OUTROS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_PARCELA=" & strNota.dVLR_PARCELA.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_REPASSE=" & strNota.dVLR_REPASSE.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_SUBSTITUICAO=" & strNota.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_SEGU=" & strNota.dVLR_SEGU.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_SUBSTITUIDO=" & strNota.dVLR_SUBSTITUIDO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        COD_USUARIO_SISTEMA=" & strNota.sCOD_USUARIO_SISTEMA & "," & vbCrLf & _
                           "        VLR_DESCONTO_GERAL=" & strNota.dVLR_DESCONTO_GERAL.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        VLR_IPI=" & strNota.dVLR_IPI.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                           "        WHERE " & vbCrLf & _
                           "        NRO_NOTA=" & strNota.sNRO_NOTA & " And " & vbCrLf & _
                           "        COD_LOJA=" & strNota.sCOD_LOJA & " AND " & vbCrLf & _
                           "        NRO_CNPJ=" & strNota.sNRO_CNPJ & " And " & vbCrLf & _
                           "        DTA_HRA_NOTA=" & strNota.sDTA_HRA_NOTA & " And " & vbCrLf & _
                           "        COD_RELACIONA=" & strNota.sCOD_RELACIONA & vbCrLf & _
                           "  END" & vbCrLf & _
                           "  ELSE" & vbCrLf & _
                           "  BEGIN" & vbCrLf & _
                           "     INSERT INTO TB_NOTA " & vbCrLf & _
                           "        (NRO_NOTA,          COD_LOJA,          NRO_CNPJ," & vbCrLf & _
                           "         DTA_HRA_NOTA,          COD_RELACIONA,          COD_FRETE," & vbCrLf & _
                           "         COD_MAQ,          DSC_ADICIONAL,          DSC_BAIRRO," & vbCrLf & _
                           "         DSC_COMPLEMENTO_TRANS,          DSC_ENDERECO_TRANS," & vbCrLf & _
                           "         DSC_FANTASIA_TRANS,          DSC_INSCRICAO_TRANS,          DSC_MARCA_TRANS," & vbCrLf & _
                           "         DSC_MUNICIPIO_TRANS, " & vbCrLf & _
                           "         DTA_EMISSAO,          DTA_VENCIMENTO," & vbCrLf & _
                           "         FLAG_SITUACAO,          FLAG_RELACIONA,          FLAG_OPERACAO,          IDE_PEDIDO," & vbCrLf & _
                           "         KEY_ELETRONICA, " & vbCrLf & _
                           "         KEY_VALIDACAO," & vbCrLf & _
                           "         NRO_CEP,          NRO_CFOP, " & vbCrLf & _
                           "         NRO_CNPJ_TRANS,          NRO_FONE_TRANS,          NRO_MODELO," & vbCrLf & _
                           "         NRO_PERIODO,          NRO_SERIE,          NRO_SSERIE," & vbCrLf & _
                           "         NRO_TRANS,          PLC_VEICULO,          QTA_PRODUTO," & vbCrLf & _
                           "         QTA_ITENS,          QTA_PARCELA,          QTA_TRANS," & vbCrLf & _
                           "         QTA_PESO_LIQUIDO,          QTA_PESO_BRUTO,          UF_NOTA," & vbCrLf & _
                           "         UF_TRANS,          UF_ENDERECO,          VLR_BASE," & vbCrLf & _
                           "         VLR_BASE_RETIDA,          VLR_BRUTO,          VLR_DESCONTO," & vbCrLf & _
                           "         VLR_DESPESAS,          VLR_FRETE,          VLR_FRETE_TRANS," & vbCrLf & _
                           "         VLR_LIQUIDO,          VLR_ICMS,          VLR_ISENTO," & vbCrLf & _
                           "         VLR_NOTA,          VLR_OUTROS,          VLR_PARCELA," & vbCrLf & _
                           "         VLR_REPASSE,          VLR_SUBSTITUICAO,          VLR_SEGU," & vbCrLf & _
                           "         VLR_SUBSTITUIDO,          COD_USUARIO_SISTEMA,          VLR_DESCONTO_GERAL," & vbCrLf & _
                           "         VLR_IPI,           DTA_ULT_ALTERACAO)" & vbCrLf & _
                           "         VALUES(" & vbCrLf & _
                           "         " & strNota.sNRO_NOTA & ",          " & strNota.sCOD_LOJA & ",          " & strNota.sNRO_CNPJ & "," & vbCrLf & _
                           "         " & strNota.sDTA_HRA_NOTA & ",          " & strNota.sCOD_RELACIONA & ",          " & strNota.sCOD_FRETE & "," & vbCrLf & _
                           "         " & strNota.sCOD_MAQ & ",          " & strNota.sDSC_ADICIONAL & ",          " & strNota.sDSC_BAIRRO & ", " & vbCrLf & _
                           "         " & strNota.sDSC_COMPLEMENTO_TRANS & ",          " & strNota.sDSC_ENDERECO_TRANS & "," & vbCrLf & _
                           "         " & strNota.sDSC_FANTASIA_TRANS & ",          " & strNota.sDSC_INSCRICAO_TRANS & ",          " & strNota.sDSC_MARCA_TRANS & "," & vbCrLf & _
                           "         " & strNota.sDSC_MUNICIPIO_TRANS & ",          " & strNota.sDTA_EMISSAO & ",          " & strNota.sDTA_VENCIMENTO & "," & vbCrLf & _
                           "         " & strNota.sFLAG_SITUACAO & ",          " & strNota.sFLAG_RELACIONA & ",          " & strNota.sFLAG_OPERACAO & ",          " & strNota.iIDE_PEDIDO & "," & vbCrLf & _
                           "         " & strNota.sKEY_ELETRONICA & ",          " & strNota.sKEY_VALIDACAO & "," & vbCrLf & _
                           "         " & strNota.sNRO_CEP & ",          " & strNota.sNRO_CFOP & ",  " & vbCrLf & _
                           "         " & strNota.sNRO_CNPJ_TRANS & ",          " & strNota.sNRO_FONE_TRANS & ",          " & strNota.sNRO_MODELO & "," & vbCrLf & _
                           "         0,          " & strNota.sNRO_SERIE & ",          " & strNota.sNRO_SSERIE & "," & vbCrLf & _
                           "         " & strNota.sNRO_TRANS & ",          " & strNota.sPLC_VEICULO & ",          " & strNota.dQTA_PRODUTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dQTA_ITENS.ToString.Replace(",", ".") & ",          " & strNota.iQTA_PARCELA & ",          " & strNota.dQTA_TRANS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dQTA_PESO_LIQUIDO.ToString.Replace(",", ".") & ",          " & strNota.dQTA_PESO_BRUTO.ToString.Replace(",", ".") & ",          " & strNota.sUF_NOTA & "," & vbCrLf & _
                           "         " & strNota.sUF_TRANS & ",          " & strNota.sUF_ENDERECO & ",          " & strNota.dVLR_BASE.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_BASE_RETIDA.ToString.Replace(",", ".") & ",          " & strNota.dVLR_BRUTO.ToString.Replace(",", ".") & ",          " & strNota.dVLR_DESCONTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_DESPESAS.ToString.Replace(",", ".") & ",          " & strNota.dVLR_FRETE.ToString.Replace(",", ".") & ",          " & strNota.dVLR_FRETE_TRANS.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_LIQUIDO.ToString.Replace(",", ".") & ",          " & strNota.dVLR_ICMS.ToString.Replace(",", ".") & ",          " & strNota.dVLR_ISENTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_NOTA.ToString.Replace(",", ".") & ",          " & strNota.dVLR_OUTROS.ToString.Replace(",", ".") & ",          " & strNota.dVLR_PARCELA.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_REPASSE.ToString.Replace(",", ".") & ",          " & strNota.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ",          " & strNota.dVLR_SEGU.ToString.Replace(",", ".") & "," & vbCrLf & _
                           "         " & strNota.dVLR_SUBSTITUIDO.ToString.Replace(",", ".") & ",          " & strNota.sCOD_USUARIO_SISTEMA & ",          " & strNota.dVLR_DESCONTO_GERAL.ToString.Replace(",", ".") & ", " & vbCrLf & _
                           "         " & strNota.dVLR_IPI.ToString.Replace(",", ".") & ",          GETDATE())" & vbCrLf & _
                           "  END "

            ' Numeric fields are embedded via ToString with every comma replaced by a dot. In a
            ' culture that writes 1234,5 the batch still gets 1234.5, which T-SQL reads as a
            ' decimal, while IDE_PEDIDO and QTA_PARCELA are concatenated as they are. The INSERT
            ' column list and its VALUES list are matched by position, so a new column must go at
            ' the same place in both, and into the SET list if updates should carry it.
            Return sSQL
        Catch ex As Exception
            ' The exception itself is dropped here, and the empty string is the only sign that no
            ' batch was built.
            Return String.Empty
        End Try
    End Function

End Class
