/*
 * Minimal order-search shape: each Item has an increment_id and nested Item1 entries carrying only
 * order_id.
 */
namespace clseCommerce.Classes.JSON.Magento
{
    public class MagentoPedidos
    {
        public Item[] items { get; set; }
    }

    public class Item
    {
        public string increment_id { get; set; }
        public Item1[] items { get; set; }
    }

    public class Item1
    {
        public int order_id { get; set; }
    }
}
