/*
 * Plain classes for deserializing a paged category list, shaped like the brand list. A root
 * ListCategory_Retorno pairs Meta paging data with Result records. Each record also carries a
 * Parent reference. Meta and Query are declared again inside this class, so they are separate
 * types from the brand list's types with the same names.
 */
using System;

namespace clseCommerce.Classes.JSON.EComPlus
{
    public class ECOMPLUS_ListCategory_Retorno
    {
        public class ListCategory_Retorno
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
            public DateTime created_at { get; set; }
            /// <summary>
            /// Parent has only an id, name and slug, with no parent of its own, so each record
            /// captures one level of ancestry.
            /// </summary>
            public Parent parent { get; set; }
            public DateTime updated_at { get; set; }
        }

        public class Parent
        {
            public string _id { get; set; }
            public string name { get; set; }
            public string slug { get; set; }
        }

    }
}
