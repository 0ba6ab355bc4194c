namespace clseCommerce.Classes.JSON.Magento
{
    /// <summary>An order's detail as the Magento REST API gives it: the buyer, the billing and delivery addresses, the totals and the items.</summary>
    public class MagentoPedido
    {
        public string increment_id { get; set; }
        public string created_at { get; set; }
        public decimal grand_total { get; set; }
        public decimal subtotal { get; set; }
        public decimal discount_amount { get; set; }
        public decimal shipping_amount { get; set; }
        public string customer_email { get; set; }
        public string customer_firstname { get; set; }
        public string customer_lastname { get; set; }
        public string customer_taxvat { get; set; }
        public Address billing_address { get; set; }
        public Extension_Attributes extension_attributes { get; set; }
        public ItemsPedidos[] items { get; set; }
    }

    /// <summary>An order item, with the order it belongs to: the product's SKU, the quantity, the unit and list prices and the line's discount.</summary>
    public class ItemsPedidos
    {
        public int order_id { get; set; }
        public int item_id { get; set; }
        public string sku { get; set; }
        public string name { get; set; }
        public decimal qty_ordered { get; set; }
        public decimal price { get; set; }
        public decimal original_price { get; set; }
        public decimal discount_amount { get; set; }
    }

    /// <summary>An address: street lines (street, number, complement, district), city, state and postcode.</summary>
    public class Address
    {
        public string firstname { get; set; }
        public string lastname { get; set; }
        public string[] street { get; set; }
        public string city { get; set; }
        public string region { get; set; }
        public string region_code { get; set; }
        public string postcode { get; set; }
        public string telephone { get; set; }
    }

    /// <summary>Where a shipment goes.</summary>
    public class Shipping
    {
        public Address address { get; set; }
    }

    /// <summary>An item of a shipment.</summary>
    public class ItemShipping
    {
    }

    /// <summary>A catalog product, named by its SKU.</summary>
    public class MagentoProdutos
    {
        public string sku { get; set; }
    }

    /// <summary>A product's stock.</summary>
    public class Stock_Item
    {
    }
}
