/*
 * Reply wrapping one offer: its id, sku, prices, stock count, a status object with id and title, a
 * discount percentage, and date and page fields typed as object.
 */
namespace clseCommerce.Classes.JSON
{
   public class FAPP_Produto_Retorno
    {
        /* JSON.Net https://json2csharp.com/json-to-csharp */
        public Offer offer { get; set; }
       
       public class Offer
        {
            public int id { get; set; }
            public string sku { get; set; }
            public int price_original { get; set; }
            public float price { get; set; }
            public int available { get; set; }
            public Status status { get; set; }
            public int percentage_discount { get; set; }
            /// <summary>
            /// Typed as object, so null or any JSON value binds without a parse error.
            /// </summary>
            public object start_date { get; set; }
            public object finish_date { get; set; }
            public object page { get; set; }
        }

        public class Status
        {
            public int id { get; set; }
            public string title { get; set; }
        }


    }
}
