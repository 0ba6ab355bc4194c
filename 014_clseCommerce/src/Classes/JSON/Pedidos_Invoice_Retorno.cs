/*
 * Holds a JSON reply of a date, an order id and a receipt string in the nested Rootobject.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class Pedidos_Invoice_Retorno
    {
        public class Rootobject
        {
            public DateTime date { get; set; }
            public string orderId { get; set; }
            public string receipt { get; set; }
        }
    }
}
