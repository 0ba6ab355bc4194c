/*
 * Shapes an outgoing JSON body for an invoice, with its number, value, dates, key, tracking data
 * and courier, plus an array of Item lines with id, price and quantity.
 */
namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Invoice_envio
    {
        public class Rootobject
        {
            public string invoiceNumber { get; set; }
            /// <summary>
            /// Integer, so no fractional amount can be carried; Item.price below has the same
            /// limit.
            /// </summary>
            public int invoiceValue { get; set; }
            public string issuanceDate { get; set; }
            public string invoiceUrl { get; set; }
            public string invoiceKey { get; set; }
            public string trackingNumber { get; set; }
            public string trackingUrl { get; set; }
            public string courier { get; set; }
            public Item[] items { get; set; }
        }

        public class Item
        {
            public string id { get; set; }
            public int price { get; set; }
            public int quantity { get; set; }
        }
    }
}
