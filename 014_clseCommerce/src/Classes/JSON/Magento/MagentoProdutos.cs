/*
 * Shapes for reading and writing Magento products. ProdutoItems wraps an array of MagentoProdutos
 * records when reading. The category, website, stock and custom-attribute types describe parts of
 * those records. For writing, MagentoProdutosUpdate wraps one MagentoProduct, so a serialized
 * update sends only name, price and stock quantity. RetornoErro captures the message and trace of
 * an error reply.
 */
namespace clseCommerce.Classes.JSON.Magento
{
    public class Extension_AttributesProduto
    {
        public int[] website_ids { get; set; }
        public Category_Links[] category_links { get; set; }
        public Stock_Item stock_item { get; set; }
    }

    public class Category_Links
    {
        public int position { get; set; }
        public string category_id { get; set; }
    }

    public class Custom_Attributes
    {
        public string attribute_code { get; set; }
        /// <summary>
        /// This is typed object so that any JSON value type can deserialize into it, and callers
        /// must inspect or cast it.
        /// </summary>
        public object value { get; set; }
    }

    public class ProdutoItems
    {
        public MagentoProdutos[] items { get; set; }
    }

    public class MagentoProdutosUpdate
    {
        public MagentoProduct product { get; set; }
    }

    public class MagentoProduct
    {
        public string name { get; set; }
        public float price { get; set; }

        public Extension_AttributesUpdate extension_attributes { get; set; }
    }

    public class Extension_AttributesUpdate
    {
        public Stock_ItemUpdate stock_item { get; set; }
    }

    public class Stock_ItemUpdate
    { 
        /// <summary>
        /// Being int, this quantity only accepts whole numbers.
        /// </summary>
        public int qty { get; set; }
    }

    class RetornoErro
    {
        public string message { get; set; }
        public string trace { get; set; }
        

    }

}
