/*
 * One result row of a reply: timestamps, job and row ids, field, message and status, all strings
 * except the integer row.
 */
namespace clseCommerce.Classes.JSON
{
    public class RAPPI_Retorno
    {
        /* 
         * 
         * https://json2csharp.com/json-to-csharp
         * 
         * 
         */

        public class Retorno
        {
           
            public string created_at { get; set; }
            public string description { get; set; }
            public string field { get; set; }
            /// <summary>
            /// The @ prefix lets the keyword internal serve as the property name.
            /// </summary>
            public string @internal { get; set; }
            public int row { get; set; }
            public string row_id { get; set; }
            public string job_id { get; set; }
            public string message { get; set; }
            public string status { get; set; }
        }

      
    }
}
