/*
 * Holds an _id and api_key pair as a plain authentication request payload.
 */
namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_Autenticacao_Envio
    {
        public class Autenticacao_Envio
        {
            public string _id { get; set; }

            public string api_key { get; set; }
        }
    }
}
