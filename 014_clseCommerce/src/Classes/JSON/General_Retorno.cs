/*
 * Holds two small payloads, each under its own Rootobject. One is an error code and message; the
 * other is a stock quantity with an unlimited flag and a date kept as an unparsed string.
 */
namespace clseCommerce.Classes.JSON
{
    public class Error_Msg_Retorno
    {
        public class Rootobject
        {
            public string code { get; set; }

            public string message { get; set; }
        }

    }

    public class Estoque_Envio
    {
        public class Rootobject
        {
            public bool unlimitedQuantity { get; set; }

            public string dateUtcOnBalanceSystem { get; set; }

            public int quantity { get; set; }
        }
    }

}
