/*
 * Holds a payload made of one status string and an array of flag strings.
 */
namespace clseCommerce.Classes.JSON
{
    class ECOMPLUS_Pedido_Invoice_Envio
    {
        public class Pedido_Invoice_Envio
        {
            public string status { get; set; }
            public string[] flags { get; set; }
        }
    }
}
