/*
 * Holds an authentication reply made of an id, an access token and its expiry. Because expires is
 * not nullable, a missing value reads as DateTime.MinValue.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_Autenticacao_Retorno
    {
        public class Autenticacao_Retorno
        {
            public string my_id { get; set; }

            public string access_token { get; set; }

            public DateTime expires { get; set; }
        }
    }
}
