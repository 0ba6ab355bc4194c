/*
 * Plain classes for deserializing a paged brand list. The root ListBrands_Retorno pairs paging
 * metadata (Meta) with an array of Result records. Property names are lowercase and underscored to
 * match the JSON keys by name. Query has no members, so nothing from the echoed query is kept.
 */
using System;

namespace clseCommerce.Classes.JSON.EComPlus
{
    public class ECOMPLUS_ListBrands_Retorno
    {
        public class ListBrands_Retorno
        {
            public Meta meta { get; set; }
            public Result[] result { get; set; }
        }

        public class Meta
        {
            public int limit { get; set; }
            public int offset { get; set; }
            public object[] sort { get; set; }
            public string[] fields { get; set; }
            public Query query { get; set; }
        }

        public class Query
        {
        }

        public class Result
        {
            public string _id { get; set; }
            public string name { get; set; }
            public string slug { get; set; }
            /// <summary>
            /// This is non-nullable, so a record without this key keeps DateTime.MinValue.
            /// </summary>
            public DateTime updated_at { get; set; }
            public DateTime created_at { get; set; }
        }
    }
}
