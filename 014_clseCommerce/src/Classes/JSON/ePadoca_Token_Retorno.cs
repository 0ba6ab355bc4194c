/*
 * Token reply holding access_token, token_type and expires_in, an integer this class stores as
 * received, with no conversion.
 */
namespace clseCommerce.Classes.JSON
{
    public class ePadoca_Token_Retorno
    {
        /* JSON.Net https://json2csharp.com/json-to-csharp */
        public class Token_Retorno
        {
            public string access_token { get; set; }
            public string token_type { get; set; }
            public int expires_in { get; set; }
        }
    }
}
