/*
 * Pieces of a Magento order payload. Extension_Attributes groups the shipping assignments, payment
 * details stored as key/value pairs, and two tax arrays. The tax arrays are typed object[], so
 * their inner structure is not bound to any class. Each Shipping_Assignments links one Shipping
 * block to its ItemShipping entries. Total holds the shipping amounts, both with and without the
 * base_ prefix.
 */
namespace clseCommerce.Classes.JSON.Magento
{
    public class Extension_Attributes
    {
        public Shipping_Assignments[] shipping_assignments { get; set; }
        public Payment_Additional_Info[] payment_additional_info { get; set; }
        public object[] applied_taxes { get; set; }
        public object[] item_applied_taxes { get; set; }
    }

    public class Shipping_Assignments
    {
        public Shipping shipping { get; set; }
        public ItemShipping[] items { get; set; }
    }

    public class Total
    {
        /// <summary>
        /// Float fields hold fractional amounts at single precision. The int fields in this class
        /// take whole numbers only.
        /// </summary>
        public float base_shipping_amount { get; set; }
        public int base_shipping_discount_amount { get; set; }
        public int base_shipping_discount_tax_compensation_amnt { get; set; }
        public float base_shipping_incl_tax { get; set; }
        public float base_shipping_invoiced { get; set; }
        public int base_shipping_tax_amount { get; set; }
        public float shipping_amount { get; set; }
        public int shipping_discount_amount { get; set; }
        public int shipping_discount_tax_compensation_amount { get; set; }
        public float shipping_incl_tax { get; set; }
        public float shipping_invoiced { get; set; }
        public int shipping_tax_amount { get; set; }
    }

    public class Payment_Additional_Info
    {
        /// <summary>
        /// Both key and value are strings, so finding one entry means scanning the array by key.
        /// </summary>
        public string key { get; set; }
        public string value { get; set; }
    }
}
