' Builds SQL Server batch text for two item tables and returns it as a string for a caller to run;
' neither method opens a connection or executes anything. Each method takes one record from
' ClassEstrutura, turns its fields into SQL literals and concatenates them into an INSERT. The
' INSERT is guarded by an IF NOT EXISTS test on that table's key columns, so a row is inserted
' only when no stored row matches those key values. InsertItensControlado adds an ELSE branch that
' updates the matching row instead, while InsertItensNota only inserts. The two methods handle
' failure differently: the first returns an empty string, and the second rethrows with its own
' name prepended.
Partial Public Class ClassCommand


    ''' <summary>
    ''' Returns an insert-or-update batch for one controlled-item record. It returns an empty string
    ''' when the receipt date is missing or when anything throws. Before the batch is assembled,
    ''' every string field of strItem used below is rewritten in place from raw text into a
    ''' ready-to-splice SQL literal. The later concatenations depend on that step, because they add
    ''' no quotes of their own. Example: sBAIRRO = "Centro" becomes 'Centro', and an empty sCOD_CID
    ''' becomes the bare keyword NULL.
    ''' </summary>
    Public Shared Function InsertItensControlado(strItem As ClassEstrutura.TB_ITENS_CONTROLADO) As String
        Dim Mensagem = String.Empty

        Try
            ' Stays empty unless the receipt-date check below passes, so the value returned at the
            ' end also acts as the "nothing to write" result.
            Dim SQL As String = String.Empty

            ' Gate for the whole method: without a receipt date no SQL is built at all. Both
            ' Nothing and "" fail this test, while a date made only of spaces passes it.
            If Not strItem.sDTA_RECEITA Is Nothing AndAlso strItem.sDTA_RECEITA <> String.Empty Then
                ' Every block below follows one pattern. Nothing or "" becomes the unquoted
                ' keyword NULL; any other value has its single quotes doubled and is wrapped in
                ' quotes. Example: O'Brien becomes 'O''Brien', which SQL Server reads back as
                ' O'Brien. Each block touches only its own field, so the order of the blocks does
                ' not matter. A value that already contains quotes from an earlier call would be
                ' quoted a second time.
                If strItem.sBAIRRO Is Nothing OrElse strItem.sBAIRRO = String.Empty Then
                    strItem.sBAIRRO = "NULL"
                Else
                    strItem.sBAIRRO = "'" + strItem.sBAIRRO.Replace("'", "''") + "'"
                End If
                If strItem.sCOD_CID Is Nothing OrElse strItem.sCOD_CID = String.Empty Then
                    strItem.sCOD_CID = "NULL"
                Else
                    strItem.sCOD_CID = "'" + strItem.sCOD_CID.Replace("'", "''") + "'"
                End If
                ' COD_LOJA is one of the seven key fields. Its converted form is reused unchanged
                ' in the INSERT values, in the existence test and in the UPDATE's WHERE clause.
                If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
                    strItem.sCOD_LOJA = "NULL"
                Else
                    strItem.sCOD_LOJA = "'" + strItem.sCOD_LOJA.Replace("'", "''") + "'"
                End If
                If strItem.sCOD_MS Is Nothing OrElse strItem.sCOD_MS = String.Empty Then
                    strItem.sCOD_MS = "NULL"
                Else
                    strItem.sCOD_MS = "'" + strItem.sCOD_MS.Replace("'", "''") + "'"
                End If
                If strItem.sCOD_ORGAO Is Nothing OrElse strItem.sCOD_ORGAO = String.Empty Then
                    strItem.sCOD_ORGAO = "NULL"
                Else
                    strItem.sCOD_ORGAO = "'" + strItem.sCOD_ORGAO.Replace("'", "''") + "'"
                End If
                ' COD_PRODUTO is also a key field. Once converted here, the same literal text
                ' identifies the row in all three places it appears in the batch.
                If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
                    strItem.sCOD_PRODUTO = "NULL"
                Else
                    strItem.sCOD_PRODUTO = "'" + strItem.sCOD_PRODUTO.Replace("'", "''") + "'"
                End If
                If strItem.sCOD_TIPO_DOCUMENTO Is Nothing OrElse strItem.sCOD_TIPO_DOCUMENTO = String.Empty Then
                    strItem.sCOD_TIPO_DOCUMENTO = "NULL"
                Else
                    strItem.sCOD_TIPO_DOCUMENTO = "'" + strItem.sCOD_TIPO_DOCUMENTO.Replace("'", "''") + "'"
                End If
                If strItem.sCOD_UF Is Nothing OrElse strItem.sCOD_UF = String.Empty Then
                    strItem.sCOD_UF = "NULL"
                Else
                    strItem.sCOD_UF = "'" + strItem.sCOD_UF.Replace("'", "''") + "'"
                End If
                If strItem.sDSC_COMPRADOR Is Nothing OrElse strItem.sDSC_COMPRADOR = String.Empty Then
                    strItem.sDSC_COMPRADOR = "NULL"
                Else
                    strItem.sDSC_COMPRADOR = "'" + strItem.sDSC_COMPRADOR.Replace("'", "''") + "'"
                End If
                If strItem.sDSC_NOTIFICACAO Is Nothing OrElse strItem.sDSC_NOTIFICACAO = String.Empty Then
                    strItem.sDSC_NOTIFICACAO = "NULL"
                Else
                    strItem.sDSC_NOTIFICACAO = "'" + strItem.sDSC_NOTIFICACAO.Replace("'", "''") + "'"
                End If
                If strItem.sDSC_OBSERVACAO Is Nothing OrElse strItem.sDSC_OBSERVACAO = String.Empty Then
                    strItem.sDSC_OBSERVACAO = "NULL"
                Else
                    strItem.sDSC_OBSERVACAO = "'" + strItem.sDSC_OBSERVACAO.Replace("'", "''") + "'"
                End If
                If strItem.sDSC_PACIENTE Is Nothing OrElse strItem.sDSC_PACIENTE = String.Empty Then
                    strItem.sDSC_PACIENTE = "NULL"
                Else
                    strItem.sDSC_PACIENTE = "'" + strItem.sDSC_PACIENTE.Replace("'", "''") + "'"
                End If
                ' The movement date is sent as the text it arrives in, only quoted; no date
                ' parsing or reformatting happens in this method.
                If strItem.sDTA_MOVIMENTACAO Is Nothing OrElse strItem.sDTA_MOVIMENTACAO = String.Empty Then
                    strItem.sDTA_MOVIMENTACAO = "NULL"
                Else
                    strItem.sDTA_MOVIMENTACAO = "'" + strItem.sDTA_MOVIMENTACAO.Replace("'", "''") + "'"
                End If
                ' The guard at the top already ensures this field is non-empty here, so only the
                ' quoting branch runs for it.
                If strItem.sDTA_RECEITA Is Nothing OrElse strItem.sDTA_RECEITA = String.Empty Then
                    strItem.sDTA_RECEITA = "NULL"
                Else
                    strItem.sDTA_RECEITA = "'" + strItem.sDTA_RECEITA.Replace("'", "''") + "'"
                End If
                If strItem.sFLG_MOVIMENTACAO Is Nothing OrElse strItem.sFLG_MOVIMENTACAO = String.Empty Then
                    strItem.sFLG_MOVIMENTACAO = "NULL"
                Else
                    strItem.sFLG_MOVIMENTACAO = "'" + strItem.sFLG_MOVIMENTACAO.Replace("'", "''") + "'"
                End If
                If strItem.sFLG_PROLONGADO Is Nothing OrElse strItem.sFLG_PROLONGADO = String.Empty Then
                    strItem.sFLG_PROLONGADO = "NULL"
                Else
                    strItem.sFLG_PROLONGADO = "'" + strItem.sFLG_PROLONGADO.Replace("'", "''") + "'"
                End If
                If strItem.sFLG_SEXO Is Nothing OrElse strItem.sFLG_SEXO = String.Empty Then
                    strItem.sFLG_SEXO = "NULL"
                Else
                    strItem.sFLG_SEXO = "'" + strItem.sFLG_SEXO.Replace("'", "''") + "'"
                End If
                ' IDE_SEQFIS is written as a quoted string in this table. InsertItensNota writes
                ' its IDE_SEQFIS as an unquoted number produced by CStr.
                If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then
                    strItem.sIDE_SEQFIS = "NULL"
                Else
                    strItem.sIDE_SEQFIS = "'" + strItem.sIDE_SEQFIS.Replace("'", "''") + "'"
                End If
                If strItem.sMUNICIPIO Is Nothing OrElse strItem.sMUNICIPIO = String.Empty Then
                    strItem.sMUNICIPIO = "NULL"
                Else
                    strItem.sMUNICIPIO = "'" + strItem.sMUNICIPIO.Replace("'", "''") + "'"
                End If
                If strItem.sNOME_LOGRADOURO Is Nothing OrElse strItem.sNOME_LOGRADOURO = String.Empty Then
                    strItem.sNOME_LOGRADOURO = "NULL"
                Else
                    strItem.sNOME_LOGRADOURO = "'" + strItem.sNOME_LOGRADOURO.Replace("'", "''") + "'"
                End If
                If strItem.sNRO_CEP Is Nothing OrElse strItem.sNRO_CEP = String.Empty Then
                    strItem.sNRO_CEP = "NULL"
                Else
                    strItem.sNRO_CEP = "'" + strItem.sNRO_CEP.Replace("'", "''") + "'"
                End If
                If strItem.sNRO_DOCUMENTO Is Nothing OrElse strItem.sNRO_DOCUMENTO = String.Empty Then
                    strItem.sNRO_DOCUMENTO = "NULL"
                Else
                    strItem.sNRO_DOCUMENTO = "'" + strItem.sNRO_DOCUMENTO.Replace("'", "''") + "'"
                End If
                If strItem.sNRO_FONE Is Nothing OrElse strItem.sNRO_FONE = String.Empty Then
                    strItem.sNRO_FONE = "NULL"
                Else
                    strItem.sNRO_FONE = "'" + strItem.sNRO_FONE.Replace("'", "''") + "'"
                End If
                ' Age is quoted like the text fields rather than written as a bare number; an
                ' empty age becomes NULL.
                If strItem.sNRO_IDADE Is Nothing OrElse strItem.sNRO_IDADE = String.Empty Then
                    strItem.sNRO_IDADE = "NULL"
                Else
                    strItem.sNRO_IDADE = "'" + strItem.sNRO_IDADE.Replace("'", "''") + "'"
                End If
                If strItem.sNRO_IMOVEL Is Nothing OrElse strItem.sNRO_IMOVEL = String.Empty Then
                    strItem.sNRO_IMOVEL = "NULL"
                Else
                    strItem.sNRO_IMOVEL = "'" + strItem.sNRO_IMOVEL.Replace("'", "''") + "'"
                End If
                If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
                    strItem.sNRO_LOTE = "NULL"
                Else
                    strItem.sNRO_LOTE = "'" + strItem.sNRO_LOTE.Replace("'", "''") + "'"
                End If
                ' Last of the key fields to be converted. From here on, every field spliced into
                ' the IF NOT EXISTS test, the VALUES list and the WHERE clause holds its literal
                ' form.
                If strItem.sNRO_MOVIMENTACAO Is Nothing OrElse strItem.sNRO_MOVIMENTACAO = String.Empty Then
                    strItem.sNRO_MOVIMENTACAO = "NULL"
                Else
                    strItem.sNRO_MOVIMENTACAO = "'" + strItem.sNRO_MOVIMENTACAO.Replace("'", "''") + "'"
                End If

                ' The existence test checks seven key columns, and each converted field is placed
                ' directly after its "=". The NOLOCK hint lets this read go ahead without taking
                ' shared locks. The same seven columns appear again in the UPDATE's WHERE clause
                ' further down, so both lists must change together. Otherwise the update could
                ' target rows the test did not check.
                SQL = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_CONTROLADO (NOLOCK) " + vbCrLf +
                " WHERE  " + vbCrLf +
                " NRO_MOVIMENTACAO = " + strItem.sNRO_MOVIMENTACAO + " AND  " + vbCrLf +
                " DTA_MOVIMENTACAO = " + strItem.sDTA_MOVIMENTACAO + " AND  " + vbCrLf +
                " DTA_RECEITA = " + strItem.sDTA_RECEITA + " AND  " + vbCrLf +
                " COD_PRODUTO = " + strItem.sCOD_PRODUTO + " AND  " + vbCrLf +
                " IDE_SEQFIS = " + strItem.sIDE_SEQFIS + " AND  " + vbCrLf +
                " FLG_MOVIMENTACAO = " + strItem.sFLG_MOVIMENTACAO + " AND  " + vbCrLf +
                " COD_LOJA = " + strItem.sCOD_LOJA + ") " + vbCrLf +
                " BEGIN " + vbCrLf
                ' INSERT branch: the column list and the VALUES list are matched only by position,
                ' so adding or moving a column means editing both lists at the same place.
                ' QTD_RECEITA is the only value not taken from a pre-quoted field. Its ToString
                ' follows the current culture, and the comma-to-dot swap turns a result like 12,5
                ' into 12.5 so SQL reads one number. The ELSE branch rewrites every non-key column
                ' from the same literals, so an empty field on a repeat call replaces a stored
                ' value with NULL.
                SQL += "  INSERT INTO TB_ITENS_CONTROLADO( " + vbCrLf +
            "     COD_LOJA," + vbCrLf +
            "     COD_PRODUTO," + vbCrLf +
            "     COD_MS," + vbCrLf +
            "     NRO_MOVIMENTACAO," + vbCrLf +
            "     FLG_MOVIMENTACAO," + vbCrLf +
            "     DTA_MOVIMENTACAO," + vbCrLf +
            "     IDE_SEQFIS," + vbCrLf +
            "     DTA_RECEITA," + vbCrLf +
            "     COD_CID," + vbCrLf +
            "     COD_TIPO_DOCUMENTO," + vbCrLf +
            "     COD_ORGAO," + vbCrLf +
            "     DSC_PACIENTE," + vbCrLf +
            "     DSC_NOTIFICACAO," + vbCrLf +
            "     NRO_DOCUMENTO," + vbCrLf +
            "     COD_UF," + vbCrLf +
            "     NRO_IDADE," + vbCrLf +
            "     FLG_SEXO," + vbCrLf +
            "     FLG_PROLONGADO," + vbCrLf +
            "     DSC_OBSERVACAO," + vbCrLf +
            "     DSC_COMPRADOR," + vbCrLf +
            "     QTD_RECEITA," + vbCrLf +
            "     NRO_LOTE," + vbCrLf +
            "     NRO_CEP," + vbCrLf +
            "     NOME_LOGRADOURO," + vbCrLf +
            "     NRO_IMOVEL," + vbCrLf +
            "     BAIRRO," + vbCrLf +
            "     MUNICIPIO," + vbCrLf +
            "     NRO_FONE) " + vbCrLf +
            "    VALUES( " + vbCrLf +
            "     " + strItem.sCOD_LOJA + "," + vbCrLf +
            "     " + strItem.sCOD_PRODUTO + "," + vbCrLf +
            "     " + strItem.sCOD_MS + "," + vbCrLf +
            "     " + strItem.sNRO_MOVIMENTACAO + "," + vbCrLf +
            "     " + strItem.sFLG_MOVIMENTACAO + "," + vbCrLf +
            "     " + strItem.sDTA_MOVIMENTACAO + "," + vbCrLf +
            "     " + strItem.sIDE_SEQFIS + "," + vbCrLf +
            "     " + strItem.sDTA_RECEITA + "," + vbCrLf +
            "     " + strItem.sCOD_CID + "," + vbCrLf +
            "     " + strItem.sCOD_TIPO_DOCUMENTO + "," + vbCrLf +
            "     " + strItem.sCOD_ORGAO + "," + vbCrLf +
            "     " + strItem.sDSC_PACIENTE + "," + vbCrLf +
            "     " + strItem.sDSC_NOTIFICACAO + "," + vbCrLf +
            "     " + strItem.sNRO_DOCUMENTO + "," + vbCrLf +
            "     " + strItem.sCOD_UF + "," + vbCrLf +
            "     " + strItem.sNRO_IDADE + "," + vbCrLf +
            "     " + strItem.sFLG_SEXO + "," + vbCrLf +
            "     " + strItem.sFLG_PROLONGADO + "," + vbCrLf +
            "     " + strItem.sDSC_OBSERVACAO + "," + vbCrLf +
            "     " + strItem.sDSC_COMPRADOR + "," + vbCrLf +
            "     " + strItem.dQTD_RECEITA.ToString.Replace(",", ".") + "," + vbCrLf +
            "     " + strItem.sNRO_LOTE + "," + vbCrLf +
            "     " + strItem.sNRO_CEP + "," + vbCrLf +
            "     " + strItem.sNOME_LOGRADOURO + "," + vbCrLf +
            "     " + strItem.sNRO_IMOVEL + "," + vbCrLf +
            "     " + strItem.sBAIRRO + "," + vbCrLf +
            "     " + strItem.sMUNICIPIO + "," + vbCrLf +
            "     " + strItem.sNRO_FONE + ") " + vbCrLf +
            " END " + vbCrLf +
             " ELSE" + vbCrLf +
             " BEGIN " + vbCrLf +
          "     UPDATE TB_ITENS_CONTROLADO SET " + vbCrLf +
          "        COD_MS=" + strItem.sCOD_MS + ", " + vbCrLf +
          "        COD_CID=" + strItem.sCOD_CID + "," + vbCrLf +
          "        COD_TIPO_DOCUMENTO=" + strItem.sCOD_TIPO_DOCUMENTO + "," + vbCrLf +
          "        COD_ORGAO=" + strItem.sCOD_ORGAO + "," + vbCrLf +
          "        DSC_PACIENTE=" + strItem.sDSC_PACIENTE + "," + vbCrLf +
          "        DSC_NOTIFICACAO=" + strItem.sDSC_NOTIFICACAO + "," + vbCrLf +
          "        NRO_DOCUMENTO=" + strItem.sNRO_DOCUMENTO + "," + vbCrLf +
          "        COD_UF=" + strItem.sCOD_UF + "," + vbCrLf +
          "        NRO_IDADE=" + strItem.sNRO_IDADE + "," + vbCrLf +
          "        FLG_SEXO=" + strItem.sFLG_SEXO + "," + vbCrLf +
          "        FLG_PROLONGADO=" + strItem.sFLG_PROLONGADO + "," + vbCrLf +
          "        DSC_OBSERVACAO=" + strItem.sDSC_OBSERVACAO + "," + vbCrLf +
          "        DSC_COMPRADOR=" + strItem.sDSC_COMPRADOR + "," + vbCrLf +
          "        QTD_RECEITA=" + strItem.dQTD_RECEITA.ToString.Replace(",", ".") + "," + vbCrLf +
          "        NRO_LOTE=" + strItem.sNRO_LOTE + "," + vbCrLf +
          "        NRO_CEP=" + strItem.sNRO_CEP + "," + vbCrLf +
          "        NOME_LOGRADOURO=" + strItem.sNOME_LOGRADOURO + "," + vbCrLf +
          "        NRO_IMOVEL=" + strItem.sNRO_IMOVEL + "," + vbCrLf +
          "        BAIRRO=" + strItem.sBAIRRO + "," + vbCrLf +
          "        MUNICIPIO=" + strItem.sMUNICIPIO + "," + vbCrLf +
          "        NRO_FONE=" + strItem.sNRO_FONE + vbCrLf +
          "     WHERE  " + vbCrLf +
          "        NRO_MOVIMENTACAO = " + strItem.sNRO_MOVIMENTACAO + " AND  " + vbCrLf +
          "        DTA_MOVIMENTACAO = " + strItem.sDTA_MOVIMENTACAO + " AND  " + vbCrLf +
          "        DTA_RECEITA = " + strItem.sDTA_RECEITA + " AND  " + vbCrLf +
          "        COD_PRODUTO = " + strItem.sCOD_PRODUTO + " AND  " + vbCrLf +
          "        IDE_SEQFIS = " + strItem.sIDE_SEQFIS + " AND  " + vbCrLf +
          "        FLG_MOVIMENTACAO = " + strItem.sFLG_MOVIMENTACAO + " AND  " + vbCrLf +
          "        COD_LOJA = " + strItem.sCOD_LOJA + vbCrLf +
          " END " + vbCrLf
            End If

            ' Holds either the complete IF/ELSE batch or the empty string left when the
            ' receipt-date check failed.
            Return SQL
        Catch ex As Exception
            ' Any exception raised while building is swallowed and turned into empty text. That is
            ' the same value as the missing-receipt-date case, so callers cannot tell the two
            ' apart from the result.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns an insert-if-absent batch for one movement-item record. There is no ELSE branch, so
    ''' when a row with the same six key values exists the batch changes nothing. Text fields are
    ''' quoted where they are spliced in rather than rewritten in place. The record therefore keeps
    ''' its raw values, apart from the null defaults and the description edit below.
    ''' </summary>
    Public Shared Function InsertItensNota(strItens As ClassEstrutura.TB_ITENS_MOVIMENTACAO) As String
        Try

            ' Accumulates the batch in two parts: the existence test with its BEGIN, then the
            ' INSERT, then the closing END.
            Dim Item As String = String.Empty

            ' Nulls become empty strings so that the Replace calls further down never run on
            ' Nothing. As a result, an absent text value is stored as '' rather than NULL, the
            ' opposite of InsertItensControlado.
            If strItens.sCOD_ADMINISTRADOR Is Nothing Then strItens.sCOD_ADMINISTRADOR = String.Empty
            If strItens.sCOD_COFINS Is Nothing Then strItens.sCOD_COFINS = String.Empty
            If strItens.sCOD_LOJA Is Nothing Then strItens.sCOD_LOJA = String.Empty
            If strItens.sCOD_MVA Is Nothing Then strItens.sCOD_MVA = String.Empty
            If strItens.sCOD_OCORRENCIA_ESTOQUE Is Nothing Then strItens.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            If strItens.sCOD_ORIGEM Is Nothing Then strItens.sCOD_ORIGEM = String.Empty
            If strItens.sCOD_PIS Is Nothing Then strItens.sCOD_PIS = String.Empty
            If strItens.sCOD_PRODUTO Is Nothing Then strItens.sCOD_PRODUTO = String.Empty
            If strItens.sCOD_SITUACAO Is Nothing Then strItens.sCOD_SITUACAO = String.Empty
            If strItens.sCOD_TRIBUTACAO Is Nothing Then strItens.sCOD_TRIBUTACAO = String.Empty
            If strItens.sCOD_UNIDADE Is Nothing Then strItens.sCOD_UNIDADE = String.Empty
            If strItens.sCOD_VENDEDOR Is Nothing Then strItens.sCOD_VENDEDOR = String.Empty
            If strItens.sDSC_CLASSIFICACAO Is Nothing Then strItens.sDSC_CLASSIFICACAO = String.Empty
            If strItens.sDSC_OPERACAO Is Nothing Then strItens.sDSC_OPERACAO = String.Empty
            If strItens.sDSC_PRODUTO Is Nothing Then strItens.sDSC_PRODUTO = String.Empty
            ' The product description has its single quotes removed outright rather than doubled,
            ' and it is spliced below without any further Replace. For example, O'Brien is stored
            ' as OBrien. This line must stay after the null default above it, or Replace would run
            ' on Nothing.
            strItens.sDSC_PRODUTO = strItens.sDSC_PRODUTO.Replace("'", "")
            If strItens.sDTA_DURACAO Is Nothing Then strItens.sDTA_DURACAO = String.Empty
            If strItens.sDTA_MOVIMENTACAO Is Nothing Then strItens.sDTA_MOVIMENTACAO = String.Empty
            If strItens.sDTA_ULT_ALTERACAO Is Nothing Then strItens.sDTA_ULT_ALTERACAO = String.Empty
            If strItens.sFLG_CGCPF Is Nothing Then strItens.sFLG_CGCPF = String.Empty
            If strItens.sFLG_COFINS Is Nothing Then strItens.sFLG_COFINS = String.Empty
            If strItens.sFLG_CONTROLE Is Nothing Then strItens.sFLG_CONTROLE = String.Empty
            If strItens.sFLG_MOVIMENTACAO Is Nothing Then strItens.sFLG_MOVIMENTACAO = String.Empty
            If strItens.sFLG_OPERACAO Is Nothing Then strItens.sFLG_OPERACAO = String.Empty
            If strItens.sFLG_PIS Is Nothing Then strItens.sFLG_PIS = String.Empty
            If strItens.sFLG_PREMIO Is Nothing Then strItens.sFLG_PREMIO = String.Empty
            If strItens.sFLG_PRIMEIRO Is Nothing Then strItens.sFLG_PRIMEIRO = String.Empty
            If strItens.sIDE_MAQUINA Is Nothing Then strItens.sIDE_MAQUINA = String.Empty
            If strItens.sNRO_CFOP Is Nothing Then strItens.sNRO_CFOP = String.Empty
            If strItens.sNRO_CGCPF Is Nothing Then strItens.sNRO_CGCPF = String.Empty
            If strItens.sNRO_CRM Is Nothing Then strItens.sNRO_CRM = String.Empty
            If strItens.sNRO_LOTE Is Nothing Then strItens.sNRO_LOTE = String.Empty
            If strItens.sNRO_MOVIMENTACAO Is Nothing Then strItens.sNRO_MOVIMENTACAO = String.Empty
            If strItens.sSTS_ITEM_MOVIMENTACAO Is Nothing Then strItens.sSTS_ITEM_MOVIMENTACAO = String.Empty

            ' FLG_KIT is the only field here that defaults to "N" instead of empty, so a record
            ' that never set it is written as 'N'. Only Nothing triggers this default; an explicit
            ' "" stays empty.
            If strItens.sFLG_KIT Is Nothing Then strItens.sFLG_KIT = "N"

            ' The four curve fields get the same empty-string default as the other text fields, so
            ' their INSERT values become '' when unset.
            If strItens.sCURVA_ABCQ Is Nothing Then strItens.sCURVA_ABCQ = String.Empty
            If strItens.sCURVA_ABCV Is Nothing Then strItens.sCURVA_ABCV = String.Empty
            If strItens.sCURVA_RANKQ Is Nothing Then strItens.sCURVA_RANKQ = String.Empty
            If strItens.sCURVA_RANKV Is Nothing Then strItens.sCURVA_RANKV = String.Empty


            ' The existence test checks six key columns. DTA_RECEITA is not part of this key,
            ' unlike the controlled-item table. Text keys are quoted here with doubled inner
            ' quotes, while IDE_SEQFIS goes in unquoted through CStr; a sequence of 3 gives
            ' IDE_SEQFIS = 3.
            Item = Item + " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " + vbCrLf +
            " WHERE  " + vbCrLf +
            " NRO_MOVIMENTACAO = '" + strItens.sNRO_MOVIMENTACAO.Replace("'", "''") + "' AND  " + vbCrLf +
            " DTA_MOVIMENTACAO = '" + strItens.sDTA_MOVIMENTACAO.Replace("'", "''") + "' AND  " + vbCrLf +
            " COD_PRODUTO = '" + strItens.sCOD_PRODUTO.Replace("'", "''") + "' AND  " + vbCrLf +
            " IDE_SEQFIS = " + CStr(strItens.iIDE_SEQFIS) + " AND  " + vbCrLf +
            " FLG_MOVIMENTACAO = '" + strItens.sFLG_MOVIMENTACAO.Replace("'", "''") + "' AND  " + vbCrLf +
            " COD_LOJA = '" + strItens.sCOD_LOJA.Replace("'", "''") + "') " + vbCrLf +
            " BEGIN " + vbCrLf

            ' Positional INSERT: the column list and the VALUES list must stay aligned entry for
            ' entry. Numeric fields go through ToString plus a comma-to-dot swap, so a VLR_ITEM of
            ' 3,75 in a comma-decimal culture becomes 3.75. Text fields become quoted literals
            ' with doubled inner quotes. DTA_ULT_ALTERACAO takes the server clock through
            ' GETDATE() when the batch runs, not a value from the record.
            Item += "INSERT INTO TB_ITENS_MOVIMENTACAO( " + vbCrLf +
           " COD_LOJA, " + vbCrLf +
           " COD_PRODUTO, " + vbCrLf +
           " NRO_MOVIMENTACAO, " + vbCrLf +
           " FLG_MOVIMENTACAO, " + vbCrLf +
           " DTA_MOVIMENTACAO, " + vbCrLf +
           " IDE_SEQFIS, " + vbCrLf +
           " DSC_PRODUTO, " + vbCrLf +
           " PER_DESC_1, " + vbCrLf +
           " PER_DESC_2, " + vbCrLf +
           " PER_DESC_3, " + vbCrLf +
           " VLR_DESC_1, " + vbCrLf +
           " VLR_DESC_2, " + vbCrLf +
           " VLR_DESC_3, " + vbCrLf +
           " VLR_DESC_CAIXA, " + vbCrLf +
           " VLR_DESC_TOTAL, " + vbCrLf +
           " COD_VENDEDOR, " + vbCrLf +
           " VLR_ITEM, " + vbCrLf +
           " VLR_LIQUIDO, " + vbCrLf +
           " QTD_ESTOQUE, " + vbCrLf +
           " QTD_ESTOQUE_ANTERIOR, " + vbCrLf +
           " NRO_CRM, " + vbCrLf +
           " COD_OCORRENCIA_ESTOQUE, " + vbCrLf +
           " FLG_PREMIO, " + vbCrLf +
           " STS_ITEM_MOVIMENTACAO, " + vbCrLf +
           " DIA_DURACAO, " + vbCrLf +
           " DTA_DURACAO, " + vbCrLf +
           " IDE_MAQUINA, " + vbCrLf +
           " VLR_PMU, " + vbCrLf +
           " VLR_COMPRA, " + vbCrLf +
           " QTD_EMBALAGEM, " + vbCrLf +
           " DSC_CLASSIFICACAO, " + vbCrLf +
           " NRO_CFOP, " + vbCrLf +
           " VLR_IPI, " + vbCrLf +
           " COD_TRIBUTACAO, " + vbCrLf +
           " COD_UNIDADE, " + vbCrLf +
           " COD_SITUACAO, " + vbCrLf +
           " PER_TRIBUTACAO, " + vbCrLf +
           " PER_SITUACAO, " + vbCrLf +
           " VLR_ICMS, " + vbCrLf +
           " COD_MVA, " + vbCrLf +
           " VLR_MVA, " + vbCrLf +
           " NRO_CGCPF, " + vbCrLf +
           " QTD_ATENDIDO, " + vbCrLf +
           " QTD_PEDIDO, " + vbCrLf +
           " QTD_RECEBIDO, " + vbCrLf +
           " COD_ORIGEM, " + vbCrLf +
           " FLG_CGCPF, " + vbCrLf +
           " DSC_OPERACAO, " + vbCrLf +
           " COD_PIS, " + vbCrLf +
           " FLG_PIS, " + vbCrLf +
           " COD_COFINS, " + vbCrLf +
           " FLG_COFINS, " + vbCrLf +
           " FLG_OPERACAO, " + vbCrLf +
           " VLR_BASE, " + vbCrLf +
           " VLR_SUBSTITUICAO, " + vbCrLf +
           " FLG_PRIMEIRO, " + vbCrLf +
           " FLG_CONTROLE, " + vbCrLf +
           " NRO_LOTE, " + vbCrLf +
           " DTA_ULT_ALTERACAO, " + vbCrLf +
           " COD_ADMINISTRADOR, " + vbCrLf +
           " VLR_TROCA, " + vbCrLf +
           " FLG_KIT,  CURVA_ABCQ , " + vbCrLf +
           " CURVA_ABCV , " + vbCrLf +
           " CURVA_RANKQ , " + vbCrLf +
           " CURVA_RANKV) " + vbCrLf +
           " VALUES( " + vbCrLf +
           " '" + strItens.sCOD_LOJA.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_PRODUTO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sNRO_MOVIMENTACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_MOVIMENTACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sDTA_MOVIMENTACAO.Replace("'", "''") + "', " + vbCrLf +
           CStr(strItens.iIDE_SEQFIS) + ", " + vbCrLf +
           " '" + strItens.sDSC_PRODUTO + "', " + vbCrLf +
           strItens.dPER_DESC_1.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dPER_DESC_2.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dPER_DESC_3.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_DESC_1.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_DESC_2.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_DESC_3.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_DESC_CAIXA.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_DESC_TOTAL.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sCOD_VENDEDOR.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_ITEM.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_LIQUIDO.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dQTD_ESTOQUE.ToString.Replace(",", ".") + "," + vbCrLf +
           strItens.dQTD_ESTOQUE_ANTERIOR.ToString.Replace(",", ".") + "," + vbCrLf +
           " '" + strItens.sNRO_CRM.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_OCORRENCIA_ESTOQUE.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_PREMIO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sSTS_ITEM_MOVIMENTACAO.Replace("'", "''") + "', " + vbCrLf +
           CStr(strItens.iDIA_DURACAO) + ", " + vbCrLf +
           " '" + strItens.sDTA_DURACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sIDE_MAQUINA.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_PMU.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_COMPRA.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dQTD_EMBALAGEM.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sDSC_CLASSIFICACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sNRO_CFOP.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_IPI.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sCOD_TRIBUTACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_UNIDADE.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_SITUACAO.Replace("'", "''") + "', " + vbCrLf +
           strItens.dPER_TRIBUTACAO.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dPER_SITUACAO.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_ICMS.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sCOD_MVA.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_MVA.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sNRO_CGCPF.Replace("'", "''") + "', " + vbCrLf +
           strItens.dQTD_ATENDIDO.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dQTD_PEDIDO.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dQTD_RECEBIDO.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sCOD_ORIGEM.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_CGCPF.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sDSC_OPERACAO.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_PIS.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_PIS.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCOD_COFINS.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_COFINS.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sFLG_OPERACAO.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_BASE.ToString.Replace(",", ".") + ", " + vbCrLf +
           strItens.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sFLG_PRIMEIRO.Replace("'", "''") + "', " + vbCrLf +
           "'" + strItens.sFLG_CONTROLE.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sNRO_LOTE.Replace("'", "''") + "', " + vbCrLf +
           " GETDATE(), " + vbCrLf +
           " '" + strItens.sCOD_ADMINISTRADOR.Replace("'", "''") + "', " + vbCrLf +
           strItens.dVLR_TROCA.ToString.Replace(",", ".") + ", " + vbCrLf +
           " '" + strItens.sFLG_KIT.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCURVA_ABCQ.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCURVA_ABCV.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCURVA_RANKQ.Replace("'", "''") + "', " + vbCrLf +
           " '" + strItens.sCURVA_RANKV.Replace("'", "''") + "') " + vbCrLf

            ' Closes the BEGIN opened after the NOT EXISTS test; no ELSE follows, so an existing
            ' row is left untouched.
            Item += " END " + vbCrLf

            ' The batch is returned unexecuted; running it is left to the caller.
            Return Item

        Catch ex As Exception
            ' Failures are rethrown with the method name on its own line above the original
            ' message. Only the message text is carried over, not the original exception object.
            Throw New Exception("InsertItensNota" + vbCrLf + ex.Message)
        End Try
    End Function
End Class
