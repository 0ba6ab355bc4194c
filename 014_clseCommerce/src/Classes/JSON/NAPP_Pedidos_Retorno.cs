/*
 * Reply entry holding id, order_id, a date parsed as DateTime, and status text.
 */
using System;

namespace clseCommerce.Classes.JSON
{
   public class NAPP_Pedidos_Retorno
    {
        public int id { get; set; }
        public int order_id { get; set; }
        public DateTime date { get; set; }
        public string status { get; set; }
    }
}
