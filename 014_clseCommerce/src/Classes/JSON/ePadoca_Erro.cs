/*
 * Error reply: status and error code, a message, a user message in en_us and pt_br variants, and
 * more_info typed as Object so any JSON value binds.
 */
using System;

namespace clseCommerce.Classes.JSON
{
   internal class ePadoca_Erro
    {

        /* JSON.Net https://json2csharp.com/json-to-csharp */
        public class Erro
        {
            public int status { get; set; }
            public int error_code { get; set; }
            public string message { get; set; }
            public User_Message user_message { get; set; }
            public Object more_info { get; set; }

        }

        public class User_Message
        {
            public string en_us { get; set; }
            public string pt_br { get; set; }
        }
    }
}
