/*
 * Models a search reply. meta echoes the query with a list of sku values, and result holds one
 * _id, sku and slug per match, or may be null or empty when nothing matched.
 */
namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_ProdutoSku_Retorno
    {
        public class ProdutoSku_Retorno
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
            public Sku sku { get; set; }
        }

        public class Sku
        {
            /// <summary>
            /// in is a reserved word in C#, so the bare name cannot be used. The elements are
            /// untyped objects and need casting before use.
            /// </summary>
            public object[] _in { get; set; }
        }

        public class Result
        {
            public string _id { get; set; }

            public string sku { get; set; }

            public string slug { get; set; }
        }
    }
}
