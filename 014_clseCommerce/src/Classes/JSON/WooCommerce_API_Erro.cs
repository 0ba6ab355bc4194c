/*
 * Shape of a WooCommerce error body: a code, a message, and a data object carrying the HTTP
 * status.
 */
namespace clseCommerce.Classes.JSON
{
    public class WooCommerce_API_Erro
    {
        public class WC_Erro
        {
            public string code { get; set; }
            public string message { get; set; }
            public Data data { get; set; }
        }
        public class Data
        {
            public int status { get; set; }
        }
    }
}
