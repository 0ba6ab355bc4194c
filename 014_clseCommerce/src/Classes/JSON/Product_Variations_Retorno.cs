/*
 * Data classes for a product-variations reply: product id, name, sales channel, availability,
 * display mode and an array of skus. Each sku carries stock, prices both as formatted strings and
 * as integers, installment data, image, seller and a measures block of floats. The empty classes
 * Dimensionsinputtype, Dimensionsmap and Dimensions accept a JSON object but keep none of its
 * keys.
 */
namespace clseCommerce.Classes.JSON
{
    public class Product_Variations_Retorno
    {

        /* https://json2csharp.com/json-to-csharp */
        public class Product_Variations
        {
            public int productId { get; set; }
            public string name { get; set; }
            public string salesChannel { get; set; }
            public bool available { get; set; }
            public string displayMode { get; set; }
            /// <summary>
            /// dimensions is object[], so an array of any element kind binds.
            /// </summary>
            public object[] dimensions { get; set; }
            public Dimensionsinputtype dimensionsInputType { get; set; }
            public Dimensionsmap dimensionsMap { get; set; }
            public Sku[] skus { get; set; }
        }

        public class Dimensionsinputtype
        {
        }

        public class Dimensionsmap
        {
        }

        public class Sku
        {
            /// <summary>
            /// sku is an int here, unlike the string sku fields in the other classes of this
            /// namespace.
            /// </summary>
            public int sku { get; set; }
            public string skuname { get; set; }
            public Dimensions dimensions { get; set; }
            public bool available { get; set; }
            public int availablequantity { get; set; }
            public string cacheVersionUsedToCallCheckout { get; set; }
            public string listPriceFormated { get; set; } //  valor original
            public int listPrice { get; set; }
            public string taxFormated { get; set; }
            public int taxAsInt { get; set; }
            public string bestPriceFormated { get; set; }
            /// <summary>
            /// bestPrice and listPrice are int fields independent of their Formated string twins;
            /// nothing in this class keeps the two in step.
            /// </summary>
            public int bestPrice { get; set; } // valor produto
            public int spotPrice { get; set; }
            public int installments { get; set; }
            public int installmentsValue { get; set; }
            public int installmentsInsterestRate { get; set; }
            public string image { get; set; }
            public string sellerId { get; set; }
            public string seller { get; set; }
            public Measures measures { get; set; }
            public float unitMultiplier { get; set; }
            public int rewardValue { get; set; }
        }

        public class Dimensions
        {
        }

        public class Measures
        {
            public float cubicweight { get; set; }
            public float height { get; set; }
            public float length { get; set; }
            public float weight { get; set; }
            public float width { get; set; }
        }
    }
}
