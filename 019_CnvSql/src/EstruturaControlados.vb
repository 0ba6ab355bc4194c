Partial Public Class CommandCnvsql

     
    Public Class EstruturaControlados
        ''' <summary>
        ''' Mirrors the TB_CONTROLADOS columns noted beside each field. Int and numeric columns are
        ''' held as String and one-character flags as Char, so the text must parse as the column's
        ''' type when it is written.
        ''' </summary>
        Public Structure TB_CONTROLADOS
            Dim _sCodDCB As String                  '[COD_DCB] [int] 
            Dim _sCodMSAtual As String              '[COD_MS_ATUAL] [varchar](7)
            Dim _sCodMS As String                   '[COD_MS] [varchar](7) 
            Dim _cFlgBMPO As Char                   '[FLAG_BMPO] [char](1)
            Dim _cFlgMensal As Char                 '[FLAG_MENSAL] [char](1)
            Dim _sCodProduto As String              '[COD_PRODUTO] [int] 
            Dim _sCodReceituario As String          '[COD_RECEITUARIO] [int] 
            Dim _cStatusControlado As Char          '[STATUS_CONTROLADO] [char](1)
            Dim _sDscApre As String                 '[DSC_APRESENTACAO] [varchar](100)
            Dim _sDscLista As String                '[DSC_LISTA] [varchar](10)
            Dim _sDscSubstancia As String           '[DSC_SUBSTANCIA] [varchar](500)
            Dim _sDscResumo As String               '[DSC_RESUMO] [varchar](500)
            Dim _cFlgSNGPC As Char                  '[FLAG_SNGPC] [char](1)
            Dim _sQtdPadrao As String               '[QTDPADRAO_VENDA] [numeric](18, 2)
            Dim _sTipoLivro As String               '[TIPO_LIVRO] [numeric](18, 0)
            Dim _sCodLoja As String                 '[COD_LOJA] [int]
        End Structure

        
    End Class

End Class
