/*
 * Models an error reply with a numeric status and error code, a message, user text in English and
 * Portuguese, and an untyped extra-info field.
 */
namespace clseCommerce.Classes.JSON
{
    class ECOMPLUS_Erro
    {
        public class Erro
        {
            public int status { get; set; }

            public int error_code { get; set; }

            public string message { get; set; }

            public User_Message user_message { get; set; }

            /// <summary>
            /// Typed as object, so extra detail of any shape is accepted, and the reader must check
            /// its runtime type before using it.
            /// </summary>
            public object more_info { get; set; }
        }

        public class User_Message
        {
            public string en_us { get; set; }

            public string pt_br { get; set; }
        }
    }
}
