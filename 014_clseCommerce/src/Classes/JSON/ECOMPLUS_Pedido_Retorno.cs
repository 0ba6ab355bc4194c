/*
 * Models the full order reply as a tree of plain property classes rooted at Pedido_Retorno.
 * Buyers, items, amounts, shipping lines, transactions and payment history hang off the root as
 * nested objects or arrays. The classes hold no logic, so readers walk from the root down. Any
 * array or nested object may be null when the data leaves it out, and value-typed fields fall back
 * to 0, false or DateTime.MinValue. Several nested types have identical shapes but are still
 * distinct types, so a value of one cannot be assigned to another without copying.
 */
using System;

namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// With no access modifier the outer class is internal, so its public nested classes can be
    /// reached only inside this assembly.
    /// </summary>
    class ECOMPLUS_Pedido_Retorno
    {
        /// <summary>
        /// Root of the order. Arrays such as buyers, items, shipping_lines and transactions are
        /// null rather than empty when absent, so check them before indexing.
        /// </summary>
        public class Pedido_Retorno
        {
            public string _id { get; set; }

            public Buyer[] buyers { get; set; }

            public Item[] items { get; set; }

            public Utm utm { get; set; }

            public string channel_type { get; set; }

            public string domain { get; set; }

            public string checkout_link { get; set; }

            public string status_link { get; set; }

            public Amount amount { get; set; }

            public Shipping_Lines[] shipping_lines { get; set; }

            public string shipping_method_label { get; set; }

            public string payment_method_label { get; set; }

            /// <summary>
            /// staff_signature and budget_only are plain bools, so an absent value cannot be told
            /// apart from false.
            /// </summary>
            public bool staff_signature { get; set; }

            public string source_name { get; set; }

            public string status { get; set; }

            public string currency_id { get; set; }

            public string currency_symbol { get; set; }

            public bool budget_only { get; set; }

            /// <summary>
            /// Being an int, the order number is capped at 2,147,483,647.
            /// </summary>
            public int number { get; set; }

            public Transaction[] transactions { get; set; }

            public Payments_History[] payments_history { get; set; }

            public Financial_Status financial_status { get; set; }
        }

        /// <summary>
        /// Utm has no members, so the only thing it can record is whether a utm object was present,
        /// as an instance or null.
        /// </summary>
        public class Utm
        {
        }

        /// <summary>
        /// All amounts are single-precision floats, which hold about seven significant digits. For
        /// example, 123456.78 is stored as 123456.78125.
        /// </summary>
        public class Amount
        {
            public float subtotal { get; set; }

            public float discount { get; set; }

            public float freight { get; set; }

            public float total { get; set; }

            public float tax { get; set; }
        }

        /// <summary>
        /// Same shape as Status further down, but a separate type, so values cannot be assigned
        /// across without copying.
        /// </summary>
        public class Financial_Status
        {
            public DateTime updated_at { get; set; }

            public string current { get; set; }
        }

        /// <summary>
        /// One buyer. photos and phones are arrays that may be null, and doc_number is a string, so
        /// leading zeros are kept.
        /// </summary>
        public class Buyer
        {
            public string _id { get; set; }

            public string main_email { get; set; }

            public string display_name { get; set; }

            public Name name { get; set; }

            public string gender { get; set; }

            public string[] photos { get; set; }

            public Phone[] phones { get; set; }

            public string registry_type { get; set; }

            public string doc_number { get; set; }
        }

        public class Name
        {
            public string given_name { get; set; }

            public string family_name { get; set; }

            public string middle_name { get; set; }
        }

        public class Phone
        {
            public string number { get; set; }
        }

        /// <summary>
        /// One order line. No line total is stored, so a caller must multiply; for example,
        /// quantity 3 and final_price 19.9 give about 59.7 in float arithmetic.
        /// </summary>
        public class Item
        {
            public int quantity { get; set; }

            public string product_id { get; set; }

            public Picture picture { get; set; }

            public string sku { get; set; }

            public string name { get; set; }

            public float price { get; set; }

            public float final_price { get; set; }

            public string _id { get; set; }
        }

        /// <summary>
        /// Four size variants, each its own one-property class holding a url. The four classes are
        /// identical in shape but not interchangeable.
        /// </summary>
        public class Picture
        {
            public Zoom zoom { get; set; }

            public Small small { get; set; }

            public Normal normal { get; set; }

            public Big big { get; set; }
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
        /// One shipping line. price, the own-hand and receipt prices, declared_value_price,
        /// total_price and discount are stored separately, and nothing here enforces any sum
        /// between them.
        /// </summary>
        public class Shipping_Lines
        {
            public string _id { get; set; }

            /// <summary>
            /// App here carries label, carrier and service fields, while transactions use the
            /// differently shaped App1.
            /// </summary>
            public App app { get; set; }

            public From from { get; set; }

            public To to { get; set; }

            public Package package { get; set; }

            public float price { get; set; }

            public float declared_value { get; set; }

            public float declared_value_price { get; set; }

            public bool own_hand { get; set; }

            public float own_hand_price { get; set; }

            public bool receipt { get; set; }

            public float receipt_price { get; set; }

            public float total_price { get; set; }

            public float discount { get; set; }

            public Delivery_Time delivery_time { get; set; }

            public Posting_Deadline posting_deadline { get; set; }

            public string[] flags { get; set; }

            public Custom_Fields[] custom_fields { get; set; }
        }

        public class App
        {
            public string _id { get; set; }

            public string label { get; set; }

            public string carrier { get; set; }

            public string carrier_doc_number { get; set; }

            public string service_code { get; set; }

            public string service_name { get; set; }
        }

        public class From
        {
            public string zip { get; set; }
        }

        /// <summary>
        /// Destination address. number is an int, so a street number that contains letters cannot
        /// be held.
        /// </summary>
        public class To
        {
            public string zip { get; set; }

            public string province_code { get; set; }

            public string name { get; set; }

            public string city { get; set; }

            public string borough { get; set; }

            public string street { get; set; }

            public int number { get; set; }

            public string complement { get; set; }
        }

        /// <summary>
        /// Each dimension and the weight pair a float value with its own unit string, so units may
        /// differ from one axis to another.
        /// </summary>
        public class Package
        {
            public Dimensions dimensions { get; set; }

            public Weight weight { get; set; }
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

        public class Weight
        {
            public float value { get; set; }

            public string unit { get; set; }
        }

        /// <summary>
        /// Counts days and flags whether they are working days. Posting_Deadline below has the same
        /// two fields plus after_approval.
        /// </summary>
        public class Delivery_Time
        {
            public int days { get; set; }

            public bool working_days { get; set; }
        }

        public class Posting_Deadline
        {
            public int days { get; set; }

            public bool working_days { get; set; }

            public bool after_approval { get; set; }
        }

        /// <summary>
        /// Free-form field/value string pairs attached to a shipping line.
        /// </summary>
        public class Custom_Fields
        {
            public string field { get; set; }

            public string value { get; set; }
        }

        /// <summary>
        /// One payment transaction. intermediator, banking_billet and payment_method may each be
        /// null when the data omits them.
        /// </summary>
        public class Transaction
        {
            public string payment_link { get; set; }

            public Intermediator intermediator { get; set; }

            public Banking_Billet banking_billet { get; set; }

            public float amount { get; set; }

            public string type { get; set; }

            public Payment_Method payment_method { get; set; }

            public App1 app { get; set; }

            public Status status { get; set; }

            public string _id { get; set; }
        }

        public class Intermediator
        {
            public string transaction_id { get; set; }

            public string transaction_code { get; set; }

            public string transaction_reference { get; set; }
        }

        /// <summary>
        /// valid_thru is a non-nullable DateTime, so an absent expiry reads as DateTime.MinValue.
        /// </summary>
        public class Banking_Billet
        {
            public string code { get; set; }

            public string link { get; set; }

            public DateTime valid_thru { get; set; }
        }

        public class Payment_Method
        {
            public string code { get; set; }

            public string name { get; set; }
        }

        /// <summary>
        /// App1 and Intermediator1 have different members from App and Intermediator, so each
        /// numbered name refers to a distinct shape.
        /// </summary>
        public class App1
        {
            public string _id { get; set; }

            public string label { get; set; }

            public Intermediator1 intermediator { get; set; }
        }

        public class Intermediator1
        {
            public string name { get; set; }

            public string link { get; set; }

            public string code { get; set; }
        }

        public class Status
        {
            public DateTime updated_at { get; set; }

            public string current { get; set; }
        }

        /// <summary>
        /// One payment history entry. transaction_id is a plain string rather than an object
        /// reference, so any link to a Transaction has to be looked up by value.
        /// </summary>
        public class Payments_History
        {
            public string status { get; set; }

            public DateTime date_time { get; set; }

            public string[] flags { get; set; }

            public bool customer_notified { get; set; }

            public string _id { get; set; }

            public string transaction_id { get; set; }

            public string notification_code { get; set; }
        }
    }
}
