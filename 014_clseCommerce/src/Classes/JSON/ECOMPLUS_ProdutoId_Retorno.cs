/*
 * Models a product reply rooted at ProdutoId_Retorno, with nested weight, dimensions and pictures,
 * a price validity window, and arrays of price-change and inventory records. Its nested classes
 * reuse names from the order reply, but they sit inside a different outer class and are distinct
 * types. This Picture also adds an _id that the order's Picture lacks. Value-typed fields fall
 * back to 0, false or DateTime.MinValue when absent, and arrays may be null.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    class ECOMPLUS_ProdutoId_Retorno
    {
        /// <summary>
        /// price, base_price and cost_price are separate floats and quantity is an int. Nothing
        /// here ties quantity to the inventory_records entries.
        /// </summary>
        public class ProdutoId_Retorno
        {
            public string _id { get; set; }

            public bool visible { get; set; }

            public bool available { get; set; }

            public bool manage_stock { get; set; }

            public string name { get; set; }

            public string sku { get; set; }

            public Picture[] pictures { get; set; }

            public float price { get; set; }

            public int quantity { get; set; }

            public string slug { get; set; }

            public string commodity_type { get; set; }

            public int ad_relevance { get; set; }

            public string currency_id { get; set; }

            public string currency_symbol { get; set; }

            public string condition { get; set; }

            public bool adult { get; set; }

            public bool auto_fill_related_products { get; set; }

            public int views { get; set; }

            public int sales { get; set; }

            public string body_html { get; set; }

            public float cost_price { get; set; }

            public Weight weight { get; set; }

            public Dimensions dimensions { get; set; }

            public Price_Effective_Date price_effective_date { get; set; }

            public float base_price { get; set; }

            /// <summary>
            /// store_id is an int, while every _id field in this file is a string.
            /// </summary>
            public int store_id { get; set; }

            /// <summary>
            /// created_at and updated_at are non-nullable, so absent values read as
            /// DateTime.MinValue.
            /// </summary>
            public DateTime created_at { get; set; }

            public Price_Change_Records[] price_change_records { get; set; }

            public DateTime updated_at { get; set; }

            /// <summary>
            /// total_sold is a float while sales is an int, so comparing the two needs a
            /// conversion.
            /// </summary>
            public float total_sold { get; set; }

            public Inventory_Records[] inventory_records { get; set; }
        }

        public class Weight
        {
            public float value { get; set; }

            public string unit { get; set; }
        }

        public class Dimensions
        {
            public Width width { get; set; }

            public Height height { get; set; }

            public Length length { get; set; }
        }

        public class Width
        {
            public float value { get; set; }

            public string unit { get; set; }
        }

        public class Height
        {
            public float value { get; set; }

            public string unit { get; set; }
        }

        public class Length
        {
            public float value { get; set; }

            public string unit { get; set; }
        }

        /// <summary>
        /// start and end are both non-nullable, so an unset bound reads as DateTime.MinValue rather
        /// than null.
        /// </summary>
        public class Price_Effective_Date
        {
            public DateTime start { get; set; }

            public DateTime end { get; set; }
        }

        public class Picture
        {
            public Zoom zoom { get; set; }

            public Small small { get; set; }

            public Normal normal { get; set; }

            public Big big { get; set; }

            public string _id { get; set; }
        }

        public class Zoom
        {
            public string url { get; set; }
        }

        public class Small
        {
            public string url { get; set; }
        }

        public class Normal
        {
            public string url { get; set; }
        }

        public class Big
        {
            public string url { get; set; }
        }

        /// <summary>
        /// One past price entry that carries its own currency fields, so an entry's currency can
        /// differ from the product's currency_id.
        /// </summary>
        public class Price_Change_Records
        {
            public DateTime date_of_change { get; set; }

            public float price { get; set; }

            public string currency_id { get; set; }

            public string currency_symbol { get; set; }

            public string _id { get; set; }
        }

        /// <summary>
        /// One inventory change, made of a date, a free-text origin string and an int quantity.
        /// </summary>
        public class Inventory_Records
        {
            public DateTime date_of_change { get; set; }

            public string origin { get; set; }

            public int quantity { get; set; }

            public string _id { get; set; }
        }
    }
}
