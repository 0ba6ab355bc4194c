/*
 * Models an outgoing product payload rooted at Produto_envio, with nested dimensions, weight,
 * brands, categories and a Specifications block of text/value lists. Unlike the reply models,
 * dimensions and weight here hold only an int value and no unit, and the price window carries only
 * an end date. Any nested object or array left unset stays null.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_Produto_Envio
    {
        public class Produto_envio
        {
            /// <summary>
            /// Nullable, so available can be left unset instead of defaulting to false.
            /// </summary>
            public bool? available { get; set; }

            public string sku { get; set; }

            public string name { get; set; }

            public string slug { get; set; }

            public string short_description { get; set; }

            public string body_html { get; set; }

            public string body_text { get; set; }

            public string meta_title { get; set; }

            public string meta_description { get; set; }

            public string[] keywords { get; set; }

            /// <summary>
            /// price, base_price, cost_price and quantity are value types, so an unset one holds 0
            /// rather than null.
            /// </summary>
            public float price { get; set; }

            public Price_Effective_Date price_effective_date { get; set; }

            public float base_price { get; set; }

            public float cost_price { get; set; }

            public int quantity { get; set; }

            public Dimensions dimensions { get; set; }

            public Weight weight { get; set; }

            public Brand[] brands { get; set; }

            public Category[] categories { get; set; }

            public Specifications specifications { get; set; }

            /// <summary>
            /// gtin and mpn are string arrays, so several codes can be sent per product and leading
            /// zeros are kept.
            /// </summary>
            public string[] gtin { get; set; }

            public string[] mpn { get; set; }
        }

        /// <summary>
        /// Only end is present, and it is non-nullable, so an unset window holds DateTime.MinValue.
        /// </summary>
        public class Price_Effective_Date
        {
            public DateTime end { get; set; }
        }

        public class Dimensions
        {
            public Width width { get; set; }

            public Height height { get; set; }

            public Length length { get; set; }
        }

        /// <summary>
        /// Width, height, length and weight use int, so a fractional measure such as 12.5 cannot be
        /// held and has to be rounded before it is assigned.
        /// </summary>
        public class Width
        {
            public int value { get; set; }
        }

        public class Height
        {
            public int value { get; set; }
        }

        public class Length
        {
            public int value { get; set; }
        }

        public class Weight
        {
            public int value { get; set; }
        }

        /// <summary>
        /// Each specification is an array of text/value pairs. All seven pair classes share one
        /// shape but are separate types.
        /// </summary>
        public class Specifications
        {
            public Age_Group[] age_group { get; set; }

            public Gender[] gender { get; set; }

            public Size[] size { get; set; }

            public Size_Type[] size_type { get; set; }

            public Size_System[] size_system { get; set; }

            public Material[] material { get; set; }

            public Color[] colors { get; set; }
        }

        public class Age_Group
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Gender
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Size
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Size_Type
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Size_System
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Material
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        public class Color
        {
            public string text { get; set; }

            public string value { get; set; }
        }

        /// <summary>
        /// Brand and Category both carry _id, name and slug. Brand also adds a logo with a url and
        /// a size string.
        /// </summary>
        public class Brand
        {
            public string _id { get; set; }

            public string name { get; set; }

            public string slug { get; set; }

            public Logo logo { get; set; }
        }

        public class Logo
        {
            public string url { get; set; }

            public string size { get; set; }
        }

        public class Category
        {
            public string _id { get; set; }

            public string name { get; set; }

            public string slug { get; set; }
        }
    }
}
