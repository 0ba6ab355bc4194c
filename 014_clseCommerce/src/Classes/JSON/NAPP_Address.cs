/*
 * Holds the receiver's name and the street-level parts of a NAPP order's delivery address as
 * strings, filled by name from the JSON. Pedidos_Retorno02 nests its own Address, so the two do
 * not clash.
 */
namespace clseCommerce.Classes.JSON
{
    /// <summary>The delivery address of a NAPP order (NAPP_Pedido_Retorno.shipping).</summary>
    public class Address
    {
        public string receiver_name { get; set; }
        public string street { get; set; }
        public string number { get; set; }
        public string complement { get; set; }
        public string neighborhood { get; set; }
        public string city { get; set; }
        public string state { get; set; }
        public string zip_code { get; set; }
    }
}
