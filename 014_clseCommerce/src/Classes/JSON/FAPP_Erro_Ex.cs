/* JSON.Net https://json2csharp.com/json-to-csharp */

namespace clseCommerce.Classes.JSON
{
   /// <summary>
   /// Error reply: an array of entries, each with a numeric code, a message and a trace.
   /// </summary>
   public class FAPP_Erro_Ex
    {
        public Error[] errors { get; set; }

        public class Error
        {
            public int code { get; set; }
            /// <summary>
            /// Typed as object, so any JSON value binds here.
            /// </summary>
            public object parameter { get; set; }
            public string message { get; set; }
            public string trace { get; set; }
        }
    }
}
