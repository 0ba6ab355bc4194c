''' <summary>
''' Product helpers of the sale screens. TabOrcamento: the positions of the sale grid's columns, as
''' 004's FuncoesClass.Desenhar lays them out and AlimentaGridItens fills them.
''' </summary>
Partial Public Class ProProdutos
    Public Enum TabOrcamento
        Produto = 2
        Descricao = 3
        Venda = 12
        Qtd = 14
        VlrTotal = 15
        Promocao = 18
        PerDescT = 19
        VlrDesc = 21
        DescProm = 24
        PercPromo = 26
        DescVal = 27
        VlrPromo = 29
        VlrLquido = 30
        Kit = 54
        PermiteDescGrupo = 55
        PermiteDesc = 58
        Controlado = 60
        CodReceita = 91
        GrupoProduto = 63
        CodigoBarra = 103
    End Enum
End Class
