namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// A delivery date together with the invoice and shipment records is what marks the order as
    /// delivered.
    /// </summary>
    public class NAPP_Entrega
    {
        /* Uma "Require" ou "Exigir" em português */
        // com os campos invoice, shipment e delivery somos capazes de determinar que o pedido foi 
        // entregue ao destinatário e assim utilizaremos o enum "entregue" no Nunaweb
        public string delivery_date { get; set; } // data e hora da entrega do pedido
    }
}
