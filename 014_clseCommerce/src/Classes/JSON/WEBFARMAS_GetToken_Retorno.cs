/*
 * Reads a JSON reply with a meta block of code and description and a response block holding a
 * token string; the outer class is internal.
 */
namespace clseCommerce.Classes.JSON
{
    class WEBFARMAS_GetToken_Retorno
    {
        public class Rootobject
        {
            public Meta meta { get; set; }
            public Response response { get; set; }
        }

        public class Meta
        {
            public int code { get; set; }
            public string description { get; set; }
        }

        public class Response
        {
            public string token { get; set; }
        }
    }
}
