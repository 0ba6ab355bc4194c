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
    ''' from UpdateOrcamentoItem; its values go into oParametros, numbered after the parameters already
    ''' there so that several items share one batch, an empty value as NULL.
    ''' </summary>
    Public Shared Function UpdateReceitaItem(ByVal strItemRec As ClassEstrutura.TB_ITENS_RECEITA, ByVal oParametros As Conexao.GenericParameter) As String
        If String.IsNullOrEmpty(strItemRec.sDTA_RECEITA) Then Return String.Empty
        Dim Q = Function(v As Object) As String
                    oParametros.AddWithValue("@REC" & oParametros.Count, If(TypeOf v Is String AndAlso v = String.Empty, DBNull.Value, v))
                    Return "@REC" & (oParametros.Count - 1)
                End Function
        Dim aChave As String() = {Q(strItemRec.sCOD_LOJA), Q(strItemRec.sNRO_ORCAMENTO), Q(strItemRec.sDTA_ORCAMENTO), Q(strItemRec.sCOD_PRODUTO), Q(strItemRec.sIDE_SEQFIS)}
        Dim sChave As String = " WHERE COD_LOJA = " & aChave(0) & " AND NRO_ORCAMENTO = " & aChave(1) &
            " AND DTA_ORCAMENTO = " & aChave(2) & " AND COD_PRODUTO = " & aChave(3) & " AND IDE_SEQFIS = " & aChave(4)
        Dim aCol As String() = {"DTA_RECEITA", "NRO_CRM", "DSC_NOTIFICACAO", "DSC_COMPRADOR", "NRO_DOCUMENTO", "FLG_SEXO",
            "DSC_PACIENTE", "COD_CID", "FLG_PROLONGADO", "NRO_IDADE", "COD_UF", "COD_ORGAO", "COD_TIPO_DOCUMENTO", "QTD_RECEITA",
            "COD_CLIENTE", "COD_DEPENDENTE", "NRO_CEP", "NOME_LOGRADOURO", "NRO_IMOVEL", "BAIRRO", "MUNICIPIO", "NRO_FONE",
            "DSC_OBSERVACAO", "IDE_RECEITA"}
        With strItemRec
            Dim aVal As String() = {Q(.sDTA_RECEITA), Q(.sNRO_CRM), Q(.sDSC_NOTIFICACAO), Q(.sDSC_COMPRADOR), Q(.sNRO_DOCUMENTO),
                Q(.sFLG_SEXO), Q(.sDSC_PACIENTE), Q(.sCOD_CID), Q(.sFLG_PROLONGADO), Q(.sNRO_IDADE), Q(.sCOD_UF), Q(.sCOD_ORGAO),
                Q(.sCOD_TIPO_DOCUMENTO), Q(.dQTD_RECEITA), Q(.sCOD_CLIENTE),
                Q(.sCOD_DEPENDENTE), Q(.sNRO_CEP), Q(.sNOME_LOGRADOURO), Q(.sNRO_IMOVEL), Q(.sBAIRRO), Q(.sMUNICIPIO),
                Q(.sNRO_FONE), Q(.sDSC_OBSERVACAO), Q(.sIDE_RECEITA)}
            Return " IF EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_RECEITA" & sChave & ") " & vbCrLf &
                   "   UPDATE TB_ITENS_RECEITA SET " & String.Join(", ", aCol.Select(Function(c, i) c & " = " & aVal(i))) & sChave & vbCrLf &
                   " ELSE " & vbCrLf &
                   "   INSERT INTO TB_ITENS_RECEITA (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO, COD_PRODUTO, IDE_SEQFIS, " & String.Join(", ", aCol) & ") " &
                   "VALUES (" & String.Join(", ", aChave) & ", " & String.Join(", ", aVal) & ") " & vbCrLf
        End With
    End Function

End Class
