/*
 * Holds a one-string payload whose only property is value.
 */
namespace clseCommerce.Classes.JSON
{
    class ECOMPLUS_Pedido_Baixado_Envio
    {
        public class Pedido_Baixado_Envio
        {
            public string value { get; set; }
        }
    }
}
