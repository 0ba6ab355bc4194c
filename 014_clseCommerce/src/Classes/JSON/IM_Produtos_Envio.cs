namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// Product payload; nullable members can be sent as null, while non-nullable ones always carry
    /// a value, zero or false by default.
    /// </summary>
    public class IM_Produtos_Envio
    {
        public int idLoja { get; set; } // id do produto na loja 
        public string departamento { get; set; } // nome do departamento em que o produto está cadastrado
        public string categoria { get; set; } // nome da categoria em que o produto está cadastrado
        public string subCategoria { get; set; } // nome da sub categoria em que o produto está cadastrado
        public string marca { get; set; } // nome da marca 
        public string unidade { get; set; } // unidade do produto 
        public string volume { get; set; } // volume do produto 
        public string codigoBarra { get; set; } //código ean do produto
        public string nome { get; set; } // nome do produto 
        /// <summary>
        /// Prices use float, so values such as 0.1 are not exact; rounding happens on
        /// serialization.
        /// </summary>
        public float valor { get; set; } // preço do produto 
        public float? valorPromocao { get; set; } // preço promocional do produto 
        public float? valorAtacado { get; set; } // valor do preço do produto em atacado 
        public float? valorCompra { get; set; } // valor do preço de compra do produto junto a fornecedor 
        /// <summary>
        /// Stock is float to allow fractional quantities such as weight-sold items.
        /// </summary>
        public float quantidadeEstoqueAtual { get; set; } // quantidade do produto em estoque 
        public float? quantidadeEstoqueMinimo { get; set; } // quantidade mínima que tem que existir em estoque para considerar disponível para venda 
        public float? quantidadeAtacado { get; set; } // quantidade de produtos para que seja considerado como venda em atacado 
        public string descricao { get; set; } // descrição/detalhamento do produto
        /// <summary>
        /// Defaults to false, so a product built without setting this is sent as inactive.
        /// </summary>
        public bool ativo { get; set; } // produto ativado e disponível para venda 
        public string plu { get; set; } // plu do produto 
        public bool validadeProxima { get; set; } // indica se a validade do produto está próxima ao vencimento 
        public string imageURL { get; set; } // URL da imagem principal do produto 

    }
}
