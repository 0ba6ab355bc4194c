/*
 * Data classes for a reply holding three arrays: brands, categories and a newer category form.
 * Brand and Category each keep a single idVTEX string, while CategoryNew keeps an array of them,
 * so one entry can map to several ids.
 */
namespace clseCommerce.Classes.JSON
{
    public class clsBrand_Category
    {
        /* https://json2csharp.com/json-to-csharp */
        public class Brand_Category
        {
            public Brand[] Brand { get; set; }
            public Category[] Category { get; set; }
            public CategoryNew[] CategoryNew { get; set; }
        }

        public class Brand
        {
            public string id { get; set; }
            public string idVTEX { get; set; }
            public string name { get; set; }
            public bool isActive { get; set; }
            public string title { get; set; }
            public string metaTagDescription { get; set; }
            /// <summary>
            /// imageUrl is object, so null or any JSON value binds.
            /// </summary>
            public object imageUrl { get; set; }
        }

        public class Category
        {
            public string id { get; set; }
            public string idVTEX { get; set; }
            public string name { get; set; }
            public string url { get; set; }
            /// <summary>
            /// Title and MetaTagDescription start uppercase, unlike the other keys; a
            /// case-sensitive serializer needs the JSON keys cased the same way.
            /// </summary>
            public string Title { get; set; }
            public string MetaTagDescription { get; set; }
        }

        public class CategoryNew
        {
            public string id { get; set; }
            public string[] idVTEX { get; set; }
            public string name { get; set; }
            public string url { get; set; }
            public string Title { get; set; }
            public string MetaTagDescription { get; set; }
        }
    }
}
