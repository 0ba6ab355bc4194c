/*
 * Maps the JSON of one order's detail onto nested types that a JSON deserializer fills by property
 * name. The Rootobject gathers the order's identifiers, creation time, totals, items, customer
 * profile and shipping data. Amounts are whole integers, so a price of 1990 read in cents is
 * 19.90. Logistics entries point back into the items array by position.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// The outer class has no members of its own; it only groups the nested types, which are named
    /// through it, as in Pedidos_Retorno02.Rootobject.
    /// </summary>
    public class Pedidos_Retorno02
    {
        /// <summary>An order's detail: customer, delivery, items and totals (values in cents).</summary>
        public class Rootobject
        {
            public string orderId { get; set; }
            public string sequence { get; set; }
            /// <summary>
            /// DateTimeOffset keeps the offset written in the JSON text together with the moment.
            /// </summary>
            public DateTimeOffset creationDate { get; set; }
            public int value { get; set; }
            /// <summary>
            /// Each entry pairs an id naming a component of the order's total with its integer
            /// value.
            /// </summary>
            public Total[] totals { get; set; }
            public Item1[] items { get; set; }
            public Clientprofiledata clientProfileData { get; set; }
            public Shippingdata shippingData { get; set; }
        }

        public class Total
        {
            public string id { get; set; }
            public int value { get; set; }
        }

        public class Item1
        {
            public string id { get; set; }
            public string refId { get; set; }
            public string ean { get; set; }
            public string name { get; set; }
            public int quantity { get; set; }
            public int price { get; set; }
            public int listPrice { get; set; }
            public int sellingPrice { get; set; }
            /// <summary>
            /// Stays null when the JSON has no priceTags, so readers must check it before looping.
            /// </summary>
            public PriceTags[] priceTags { get; set; }
            public Additionalinfo additionalInfo { get; set; }
        }

        /// <summary>A price change applied to an item (a promotion or a gift).</summary>
        public class PriceTags
        {
            public string name { get; set; }
            public int value { get; set; }
        }

        public class Additionalinfo
        {
            public Dimension dimension { get; set; }
        }

        public class Dimension
        {
            /// <summary>
            /// Item weight, a float, unlike the integer money fields.
            /// </summary>
            public float weight { get; set; }
        }

        public class Clientprofiledata
        {
            public string firstName { get; set; }
            public string lastName { get; set; }
            public string document { get; set; }
            /// <summary>
            /// Declared as object so any JSON value, null, text or otherwise, fits without failing
            /// the read.
            /// </summary>
            public object corporateDocument { get; set; }
            public string phone { get; set; }
        }

        public class Shippingdata
        {
            public Address address { get; set; }
            public Logisticsinfo[] logisticsInfo { get; set; }
        }

        /// <summary>
        /// Inside this class, this Address hides clseCommerce.Classes.JSON.Address, so
        /// Shippingdata.address gets these camel-case fields.
        /// </summary>
        public class Address
        {
            public string receiverName { get; set; }
            public string postalCode { get; set; }
            public string city { get; set; }
            public string state { get; set; }
            public string street { get; set; }
            public string number { get; set; }
            public string neighborhood { get; set; }
            /// <summary>
            /// Declared as object like corporateDocument, so a null or non-text complement still
            /// deserializes.
            /// </summary>
            public object complement { get; set; }
        }

        /// <summary>An item's delivery: its index among the order's items, its freight (cents) and carriers.</summary>
        public class Logisticsinfo
        {
            /// <summary>
            /// itemIndex 0 refers to items[0], 1 to items[1], and so on.
            /// </summary>
            public int itemIndex { get; set; }
            public int sellingPrice { get; set; }
            public Deliveryid[] deliveryIds { get; set; }
        }

        public class Deliveryid
        {
            public string courierId { get; set; }
            public string courierName { get; set; }
        }
    }
}
