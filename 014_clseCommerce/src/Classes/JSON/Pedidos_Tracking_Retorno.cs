/*
 * Holds the same date, order id and receipt fields as Pedidos_Invoice_Retorno, under a separate
 * type.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Tracking_Retorno
    {
        public class Rootobject
        {
            public DateTime date { get; set; }
            public string orderId { get; set; }
            public string receipt { get; set; }
        }
    }
}
