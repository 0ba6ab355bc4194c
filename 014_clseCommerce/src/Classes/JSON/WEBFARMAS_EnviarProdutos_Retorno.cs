/*
 * Reads a JSON reply made of a meta block with a numeric code and description, and a response
 * block with a url and a mime string.
 */
namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// No access modifier, so the class is internal to its assembly.
    /// </summary>
    class WEBFARMAS_EnviarProdutos_Retorno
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
            public string url { get; set; }
            public string mime { get; set; }
        }
    }
}
