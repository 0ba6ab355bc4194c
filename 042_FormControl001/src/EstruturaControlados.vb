''' <summary>
''' Groups the fields of one controlled-product record that ComandoControlados copies into its
''' TB_CONTROLADO insert and update text; _sCodMSAtual holds the stored MS code used for matching,
''' _sCodMS the new one.
''' </summary>
Public Class EstruturaControlados

    Public Structure TB_CONTROLADOS
        Dim _cFlgBMPO As Char
        Dim _cFlgMensal As Char
        Dim _cStatusControlado As Char
        Dim _cFlgSNGPC As Char
        Dim _sCodDCB As String
        Dim _sCodMSAtual As String
        Dim _sCodMS As String
        Dim _sCodProduto As String
        Dim _sCodReceituario As String
        Dim _sDscApre As String
        Dim _sDscLista As String
        Dim _sDscSubstancia As String
        Dim _sDscResumo As String
        Dim _sQtdPadrao As String
        Dim _sTipoLivro As String
        Dim _sCodLoja As String
    End Structure

End Class
