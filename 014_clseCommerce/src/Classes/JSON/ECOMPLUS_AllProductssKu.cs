/*
 * Data classes for a JSON reply listing products: a meta block whose query is an empty object,
 * plus an array of results, each carrying an id, sku and slug.
 */
namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_AllProductssKu
    {
        /* https://json2csharp.com/json-to-csharp */
        public class AllProductssKu
        {
            public Meta meta { get; set; }
            public Result[] result { get; set; }
        }

        public class Meta
        {
            public Query query { get; set; }
        }

        public class Query
        {
        }

        public class Result
        {
            public string _id { get; set; }
            public string sku { get; set; }
            public string slug { get; set; }
        }


    }
}
