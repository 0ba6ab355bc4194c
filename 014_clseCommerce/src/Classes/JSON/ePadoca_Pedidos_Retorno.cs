namespace clseCommerce.Classes.JSON.ePadoca_Pedidos_Retorno
{
    /// <summary>
    /// An ePadoca order: its kind (tipoPedido) and delivery (tipoEntrega), the customer and address, the
    /// values as text with a decimal point, and the products.
    /// </summary>
    public class Pedidos_Retorno
    {
        public string guid { get; set; }
        public string numero { get; set; }
        public string tipoPedido { get; set; }
        public int tipoEntrega { get; set; }
        /// <summary>The order's day and time as the service writes it ("dd/MM às HH:mm"), the year left out.</summary>
        public string dataCadastro { get; set; }
        public string usuarioConsumidorNome { get; set; }
        public string cpf { get; set; }
        public string email { get; set; }
        public string telefone { get; set; }
        public string enderecoLogradouro { get; set; }
        public string enderecoNumero { get; set; }
        public string enderecoComplemento { get; set; }
        public string enderecoBairro { get; set; }
        public string enderecoCidade { get; set; }
        public string enderecoSiglaEstado { get; set; }
        public string enderecoCep { get; set; }
        public string valorSubTotal { get; set; }
        public string valorDesconto { get; set; }
        public string valorFrete { get; set; }
        public string valorTotal { get; set; }
        public Produtol[] produtoL { get; set; }
    }

    /// <summary>A product of the order.</summary>
    public class Produtol
    {
        public string guid { get; set; }
        public string sku { get; set; }
        public string nome { get; set; }
        public double quantidade { get; set; }
        public double valor { get; set; }
    }
}
