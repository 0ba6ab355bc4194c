/*
 * Data classes for two JSON payloads: one carries an array of invoices identified by number, the
 * other an array of tracking codes, each with a code and a link.
 */
namespace clseCommerce.Classes.JSON
{
    internal class ECOMPLUS_Pedido_Remessa_Envio
    {

        public class Pedido_Remessa_Envio
        {
            /* https://json2csharp.com/json-to-csharp */

            public Invoice[] invoices { get; set; }

        }

        public class Pedido_Remessa_Tracking_Envio
        {
            public Tracking_Codes[] tracking_codes { get; set; }
        }


        public class Invoice
        {
            public string number { get; set; }
        }



        public class Tracking_Codes
        {
            public string code { get; set; }
            public string link { get; set; }
        }


    }
}
