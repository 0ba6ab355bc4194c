Partial Public Class ComandoClass

    ''' <summary>
    ''' The quote's items, by the caller's @NROORCAMENTO, @DTAORCAMENTO and @CODLOJA.
    ''' </summary>
    Public Shared Function VerificaItensOrc() As String
        Return " SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO (NOLOCK) " & vbCrLf &
               " WHERE NRO_ORCAMENTO = @NROORCAMENTO AND DTA_ORCAMENTO = @DTAORCAMENTO AND COD_LOJA = @CODLOJA " & vbCrLf
    End Function

    ''' <summary>
    ''' The sale made from the quote, by the caller's @NROORCAMENTO, @DTAORCAMENTO and @CODLOJA.
    ''' </summary>
    Public Shared Function VerificaVenda() As String
        Return " SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & vbCrLf &
               " WHERE NRO_ORCAMENTO = @NROORCAMENTO AND DTA_ORCAMENTO = @DTAORCAMENTO AND COD_LOJA = @CODLOJA " & vbCrLf
    End Function

    ''' <summary>
    ''' Writes the prescription of a quote item (TB_ITENS_RECEITA), inserting it the first time. An
    ''' item without a prescription date gives no text. The text joins the batch the callers build
    ''' from UpdateOrcamentoItem, so its values are literals quoted as that one quotes them.
    ''' </summary>
    Public Shared Function UpdateReceitaItem(ByVal strItemRec As ClassEstrutura.TB_ITENS_RECEITA) As String
        If String.IsNullOrEmpty(strItemRec.sDTA_RECEITA) Then Return String.Empty
        Dim Q = Function(s As String) If(String.IsNullOrEmpty(s), "NULL", "'" & s.Replace("'", "''") & "'")
        Dim sChave As String = " WHERE COD_LOJA = " & Q(strItemRec.sCOD_LOJA) & " AND NRO_ORCAMENTO = " & Q(strItemRec.sNRO_ORCAMENTO) &
            " AND DTA_ORCAMENTO = " & Q(strItemRec.sDTA_ORCAMENTO) & " AND COD_PRODUTO = " & Q(strItemRec.sCOD_PRODUTO) &
            " AND IDE_SEQFIS = " & Q(strItemRec.sIDE_SEQFIS)
        Dim aCol As String() = {"DTA_RECEITA", "NRO_CRM", "DSC_NOTIFICACAO", "DSC_COMPRADOR", "NRO_DOCUMENTO", "FLG_SEXO",
            "DSC_PACIENTE", "COD_CID", "FLG_PROLONGADO", "NRO_IDADE", "COD_UF", "COD_ORGAO", "COD_TIPO_DOCUMENTO", "QTD_RECEITA",
            "COD_CLIENTE", "COD_DEPENDENTE", "NRO_CEP", "NOME_LOGRADOURO", "NRO_IMOVEL", "BAIRRO", "MUNICIPIO", "NRO_FONE",
            "DSC_OBSERVACAO", "IDE_RECEITA"}
        With strItemRec
            Dim aVal As String() = {Q(.sDTA_RECEITA), Q(.sNRO_CRM), Q(.sDSC_NOTIFICACAO), Q(.sDSC_COMPRADOR), Q(.sNRO_DOCUMENTO),
                Q(.sFLG_SEXO), Q(.sDSC_PACIENTE), Q(.sCOD_CID), Q(.sFLG_PROLONGADO), Q(.sNRO_IDADE), Q(.sCOD_UF), Q(.sCOD_ORGAO),
                Q(.sCOD_TIPO_DOCUMENTO), .dQTD_RECEITA.ToString(Globalization.CultureInfo.InvariantCulture), Q(.sCOD_CLIENTE),
                Q(.sCOD_DEPENDENTE), Q(.sNRO_CEP), Q(.sNOME_LOGRADOURO), Q(.sNRO_IMOVEL), Q(.sBAIRRO), Q(.sMUNICIPIO),
                Q(.sNRO_FONE), Q(.sDSC_OBSERVACAO), Q(.sIDE_RECEITA)}
            Return " IF EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_RECEITA" & sChave & ") " & vbCrLf &
                   "   UPDATE TB_ITENS_RECEITA SET " & String.Join(", ", aCol.Select(Function(c, i) c & " = " & aVal(i))) & sChave & vbCrLf &
                   " ELSE " & vbCrLf &
                   "   INSERT INTO TB_ITENS_RECEITA (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, COD_PRODUTO, IDE_SEQFIS, " & String.Join(", ", aCol) & ") " &
                   "VALUES (" & Q(.sCOD_LOJA) & ", " & Q(.sNRO_ORCAMENTO) & ", " & Q(.sDTA_ORCAMENTO) & ", " & Q(.sCOD_PRODUTO) & ", " &
                   Q(.sIDE_SEQFIS) & ", " & String.Join(", ", aVal) & ") " & vbCrLf
        End With
    End Function

End Class
