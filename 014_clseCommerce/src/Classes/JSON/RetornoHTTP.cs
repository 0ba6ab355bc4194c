/*
 * Bundles a numeric return code, a message and the raw API result string.
 */
namespace clseCommerce.Classes.JSON
{
    public class RetornoHTTP
    {
        public class Rootobject
        {
            public int RetornoCodigo { get; set; }
            public string RetornoMensagem { get; set; }
            public string APIRestResult { get; set; }
        }
    }
}
