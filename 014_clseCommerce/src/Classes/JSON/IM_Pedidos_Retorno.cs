namespace clseCommerce.Classes.JSON
{
   public class IM_Pedidos_Retorno
    {
        /// <summary>
        /// The int id and the string codigoPedido are separate identifiers for the same order.
        /// </summary>
        public int id { get; set; } // id loja do pedido 
        public string codigoPedido { get; set; } // código loja do pedido 
        public string status { get; set; } // status do pedido 
        public int idLoja { get; set; } // id da loja fornecido inicialmente
    }
}
