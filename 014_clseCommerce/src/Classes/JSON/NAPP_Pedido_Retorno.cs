/*
 * Data classes for one order reply: code, date, status, totals, shipping with an address,
 * customer, line items, outgoing channel and seller. Each item nests its own sku block and
 * per-item amounts in Values_Amount1, kept apart from the order-level Values_Amount. These classes
 * sit directly in the namespace rather than inside a container class, so another top-level class
 * named Item, Sku or Customer in this namespace would clash.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    public class NAPP_Pedido_Retorno
    {
        /* JSON.Net https://json2csharp.com/json-to-csharp */
        /* https://jsonlint.com/ */

        public string code { get; set; }
        /// <summary>
        /// date binds to DateTime, so the JSON value must be a parsable date for deserialization to
        /// succeed.
        /// </summary>
        public DateTime date { get; set; }
        public string status { get; set; }
        public Values_Amount values_amount { get; set; }
        public Shipping shipping { get; set; }
        public Customer customer { get; set; }
        public Item[] items { get; set; }
        public Channel_Out channel_out { get; set; }
        public Seller seller { get; set; }
    }

    public class Values_Amount
    {
        /// <summary>
        /// The nullable amounts stay null when their key is absent, whereas items and total read 0
        /// in that case.
        /// </summary>
        public float? shipping { get; set; }
        public float? discount { get; set; }
        public float? additional { get; set; }
        public float items { get; set; }
        public int change { get; set; }
        public float total { get; set; }
    }

    public class Shipping
    {
        public string type { get; set; }
        public string responsible { get; set; }
        public Address address { get; set; }
    }

    public class Customer
    {
        public string name { get; set; }
        public string document { get; set; }
        public string email { get; set; }
    }

    public class Channel_Out
    {
        public string name { get; set; }
    }

    public class Seller
    {
        public string document { get; set; }
        public string trade_name { get; set; }
        public string name { get; set; }
    }

    public class Item
    {
        public string name { get; set; }
        public string external_sku { get; set; }
        public string external_ean { get; set; }
        public string external_image_url { get; set; }
        public int quantity { get; set; }
        public Sku sku { get; set; }
        public Values_Amount1 values_amount { get; set; }
    }

    public class Sku
    {
        public string sku { get; set; }
        public string ean { get; set; }
        public string external_id { get; set; }
    }

    public class Values_Amount1
    {
        public float unit { get; set; }
        /// <summary>
        /// Same rule as the order totals: shipping, discount and additional read null when absent,
        /// unit and total read 0.
        /// </summary>
        public float? shipping { get; set; }
        public float? discount { get; set; }
        public float? additional { get; set; }
        public float total { get; set; }
    }



}
