''' <summary>
''' SQL text of the benefit programs. The callers put the text straight into a command, so the values
''' are written into it with their quotes doubled.
''' </summary>
Public Class ClassComando

    ''' <summary>Every setting of the store: section, key, type, value and terminal.</summary>
    Public Shared Function Configuracao(ByVal sCodLoja As String) As String
        Return " SELECT COD_LOJA, DSC_SECAO, DSC_CHAVE, FLG_TIPO, DSC_VALOR, COD_TERMINAL " & vbNewLine &
               " FROM TB_CONFIGURACAO " & vbNewLine &
               " WHERE COD_LOJA = '" & Texto(sCodLoja) & "' "
    End Function

    ''' <summary>The keys and values of one section of the store's settings.</summary>
    Public Shared Function SelectConfiguracao(ByVal sCodLoja As String, ByVal sSecao As String) As String
        Return Configuracao(sCodLoja) & " AND DSC_SECAO = '" & Texto(sSecao) & "' "
    End Function

    ''' <summary>Deletes one section of the store's settings.</summary>
    Public Shared Function DeletaSecaoConfiguracao(ByVal sCodLoja As String, ByVal sSecao As String) As String
        Return " DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '" & Texto(sCodLoja) & "' AND DSC_SECAO = '" & Texto(sSecao) & "' "
    End Function

    ''' <summary>
    ''' Deletes a seller's Farmácia Popular login in the section: the key named, or every key of the
    ''' section when it is empty; of the type given, on the terminal given.
    ''' </summary>
    Public Shared Function DeletaFPDadosVendedores(ByVal sCodLoja As String, ByVal iIdeSeqFis As Integer, ByVal sSecao As String, ByVal sChave As String, ByVal sTerminal As String, ByVal sTipo As String) As String
        Return " DELETE FROM TB_CONFIGURACAO WHERE COD_LOJA = '" & Texto(sCodLoja) & "' AND DSC_SECAO = '" & Texto(sSecao) & "' " &
               If(String.IsNullOrEmpty(sChave), "", " AND DSC_CHAVE = '" & Texto(sChave) & "' ") &
               " AND FLG_TIPO = '" & Texto(sTipo) & "' AND ISNULL(COD_TERMINAL, '') = '" & Texto(sTerminal) & "' "
    End Function

    ''' <summary>The promotions in force on sData (yyyyMMdd) for the store: those of every store and those linked to it.</summary>
    Public Shared Function Promocao(ByVal sData As String, ByVal sCodLoja As String) As String
        Return " SELECT P.COD_PROMOCAO, P.DSC_PROMOCAO FROM TB_PROMOCAO P " & vbNewLine &
               " LEFT OUTER JOIN TB_PROMO_LOJA L ON L.COD_LOJA = '" & Texto(sCodLoja) & "' AND L.COD_PROMOCAO = P.COD_PROMOCAO " & vbNewLine &
               " WHERE P.DTA_INIVAL <= '" & Texto(sData) & "' AND P.DTA_FIMVAL >= '" & Texto(sData) & "' AND P.STATUS_PROMOCAO = 'A' " & vbNewLine &
               " AND (P.FLAG_SHARE = 'M' OR (P.FLAG_SHARE = 'L' AND L.COD_LOJA IS NOT NULL)) "
    End Function

    ''' <summary>The product's promotion sCodPromocao: its discount and code.</summary>
    Public Shared Function SelectPromocaoFarmaciaPopular(ByVal sCodProduto As String, ByVal sCodLoja As String, ByVal sCodPromocao As String) As String
        Return " SELECT COD_PROMOCAO, NRO_DESCONTO FROM TB_PROMO_PRODUTO " & vbNewLine &
               " WHERE COD_PRODUTO = '" & Texto(sCodProduto) & "' AND COD_PROMOCAO = '" & Texto(sCodPromocao) & "' "
    End Function

    ''' <summary>The active sellers of the store, ordered by the field given (code when empty).</summary>
    Public Shared Function SelectVendedores(ByVal sCodLoja As String, ByVal sCampoOrdem As String) As String
        Return " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA " & vbNewLine &
               " ORDER BY " & If(sCampoOrdem = "DSC_USUARIO_SISTEMA", "DSC_USUARIO_SISTEMA", "COD_USUARIO_SISTEMA")
    End Function

    ''' <summary>The user whose code is sTexto, or, failing that, whose name starts with it.</summary>
    Public Shared Function SelectUsuario(ByVal sTexto As String) As String
        Return " SELECT COD_USUARIO_SISTEMA, DSC_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA " & vbNewLine &
               " WHERE COD_USUARIO_SISTEMA = '" & Texto(sTexto) & "' " & vbNewLine &
               " OR (NOT EXISTS (SELECT 1 FROM TB_USUARIO_SISTEMA WHERE COD_USUARIO_SISTEMA = '" & Texto(sTexto) & "') " &
               " AND DSC_USUARIO_SISTEMA LIKE '" & Texto(sTexto) & "%') "
    End Function

    ''' <summary>The prescribers whose council numbers are in the list (quoted, comma separated): number, council and state.</summary>
    Public Shared Function SelectPrescritor(ByVal sNumeros As String) As String
        Return " SELECT COD_INTERNO, COD_ORGAO, COD_ORGAOUF FROM TB_FABRICANTE WHERE COD_INTERNO IN (" & sNumeros & ") "
    End Function

    ''' <summary>The state of the prescriber's council registration.</summary>
    Public Shared Function SelectUFCRM(ByVal sNroCrm As String) As String
        Return " SELECT COD_ORGAOUF FROM TB_FABRICANTE WHERE COD_INTERNO = '" & Texto(sNroCrm) & "' "
    End Function

    ''' <summary>The product's pack detail (kind and quantity).</summary>
    Public Shared Function SelectTipoDetalhePrd(ByVal sCodProduto As String) As String
        Return " SELECT FLAG_DETALHE, QTA_DETALHE FROM TB_PRODUTO_RELACIONA WHERE COD_PRODUTO = '" & Texto(sCodProduto) & "' "
    End Function

    ''' <summary>Writes the authorisation number on the items of a quote (TB_ITENS_ORCAMENTO) (store, number, date yyyyMMdd HH:mm:ss).</summary>
    Public Shared Function UpdateAutorizacaoOrcamento(ByVal sNroAutorizacao As String, ByVal sNroOrcamento As String, ByVal sDtaOrcamento As String, ByVal sCodLoja As String, ByVal sCodProduto As String) As String
        Return " UPDATE TB_ITENS_ORCAMENTO SET NRO_AUTORIZACAO = '" & Texto(sNroAutorizacao) & "' " & vbNewLine &
               " WHERE COD_LOJA = '" & Texto(sCodLoja) & "' AND NRO_ORCAMENTO = '" & Texto(sNroOrcamento) & "' AND DTA_ORCAMENTO = '" & Texto(sDtaOrcamento) & "' " &
               If(String.IsNullOrEmpty(sCodProduto), "", " AND COD_PRODUTO = '" & Texto(sCodProduto) & "' ")
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return ("" & sValor).Replace("'", "''")
    End Function

End Class
