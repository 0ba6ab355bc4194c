using System;

namespace clseCommerce.Classes.JSON
{
    /// <summary>
    /// Paged order listing; meta echoes the limit, offset and filter used, so the next page starts
    /// at offset plus limit.
    /// </summary>
    internal class ECOMPLUS_Pedidos_Retorno
    {
        /* https://json2csharp.com/json-to-csharp */
        public class Pedidos_Retorno
        {
            public Meta meta { get; set; }
            public Result[] result { get; set; }
        }

        public class Meta
        {
            public int limit { get; set; }
            public int offset { get; set; }
            public object[] sort { get; set; }
            public string[] fields { get; set; }
            public Query query { get; set; }
        }

        public class Query
        {
            /// <summary>
            /// The property names join the dotted filter keys of the query, so they must match the
            /// keys as the response sends them.
            /// </summary>
            public string financial_statuscurrent { get; set; }
            public Hidden_MetafieldsValue hidden_metafieldsvalue { get; set; }
        }

        public class Hidden_MetafieldsValue
        {
            public string ne { get; set; }
        }

        public class Result
        {
            public string _id { get; set; } // id do pedido
            public Buyer[] buyers { get; set; } // dados do comprador
            public Item[] items { get; set; } // dados do produto
            public Amount amount { get; set; } // dados dos valores 
            public string shipping_method_label { get; set; }
            public string payment_method_label { get; set; }
            public string source_name { get; set; }
            public string status { get; set; }
            /// <summary>
            /// The dates are non-nullable DateTime, so a missing value makes deserialization fail.
            /// </summary>
            public DateTime created_at { get; set; } // data criação do pedido
            /// <summary>
            /// The number is the human order number, separate from the _id used in API calls.
            /// </summary>
            public int number { get; set; } // número do pedido 
            public DateTime updated_at { get; set; } //  data atualização do pedido na API
            public Financial_Status financial_status { get; set; } // status do financeiro
        }

        public class Amount
        {
            public float subtotal { get; set; } // valor dos produtos
            /// <summary>
            /// Discount is float like the other amounts, so a fractional discount fits.
            /// </summary>
            public float discount { get; set; } // valor do desconto 
            public float freight { get; set; } // valor do frete 
            public float total { get; set; } // total do pedido 
        }

        public class Financial_Status
        {
            public DateTime updated_at { get; set; }
            public string current { get; set; }
        }

        public class Buyer // dados do comprado
        {
            public string _id { get; set; } // id único do comprador na plataforma 
            public string main_email { get; set; } // email principal configurado na loja 
            public string display_name { get; set; } // nome do comprador para exibição 
        }

        public class Item
        {
            public int quantity { get; set; } // quantidade vendida 
            public string product_id { get; set; } // referência para id do produto na API
            public string sku { get; set; } // código único do produto 
            public string name { get; set; } // nome por extenso do produto 
        }




    }
}
