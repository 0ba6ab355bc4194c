/*
 * Defines the object shape of a sale payload. Envio is the root and holds delivery and buyer
 * details, the platform, product lines, payments and invoices. Property names use lowercase with
 * underscores and carry no mapping attributes, so a name-based deserializer binds only identically
 * named keys. PutVendas reads pedido_id, data_pedido, status, integracao_id and the first
 * invoice's chave, and stores the raw JSON text separately.
 */
namespace Nexus.JSON
{
    class Vendas
    {
        /// <summary>
        /// Root of one sale; its pedido_id together with data_pedido is the key PutVendas uses to
        /// choose between insert and update.
        /// </summary>
        public class Envio
        {
            public string status { get; set; }
            public Entrega entrega { get; set; }
            public Produto[] produtos { get; set; }
            public Comprador comprador { get; set; }
            public string pedido_id { get; set; }
            public Pagamento[] pagamentos { get; set; }
            public Plataforma plataforma { get; set; }
            /// <summary>
            /// Typed as object so that null, a scalar or a nested object can be held without a
            /// fixed shape; mlb, variacao_id, tipo_anuncio, numero_serial and programa_envio follow
            /// the same pattern.
            /// </summary>
            public object carrinho_ml { get; set; }
            /// <summary>
            /// Kept as text and bound as an untyped parameter, so PostgreSQL converts it when it is
            /// stored into data_inclusao or compared with it.
            /// </summary>
            public string data_pedido { get; set; }
            /// <summary>
            /// PutVendas indexes the first element, so a sale passed to it must carry at least one
            /// invoice.
            /// </summary>
            public Faturamento[] faturamento { get; set; }
            /// <summary>
            /// Money values use float, which holds only about seven significant digits.
            /// </summary>
            public float total_frete { get; set; }
            public int vendedor_id { get; set; }
            public float total_pedido { get; set; }
            public int integracao_id { get; set; }
            public float total_sem_frete { get; set; }
            public string ultima_atualizacao { get; set; }
        }

        public class Entrega
        {
            public string uf { get; set; }
            public string cep { get; set; }
            public string fone { get; set; }
            public string nome { get; set; }
            public string email { get; set; }
            public string bairro { get; set; }
            public string cidade { get; set; }
            public string numero { get; set; }
            public string endereco { get; set; }
            public string complemento { get; set; }
            public string forma_envio { get; set; }
            public object programa_envio { get; set; }
            public string transportadora { get; set; }
            public string codigo_rastreio { get; set; }


        }

        public class Comprador
        {
            public string uf { get; set; }
            public string cep { get; set; }
            public string fone { get; set; }
            public string nome { get; set; }
            public string pais { get; set; }
            public string email { get; set; }
            public string bairro { get; set; }
            public string cidade { get; set; }
            public string numero { get; set; }
            public string apelido { get; set; }
            public string celular { get; set; }
            public string endereco { get; set; }
            public string documento { get; set; }
            public string complemento { get; set; }

        }

        public class Plataforma
        {
            public int id { get; set; }
            public string nome { get; set; }

        }

        /// <summary>
        /// One order line; valor_total, valor_unitario and desconto are taken as given, with no
        /// calculation between them in this code.
        /// </summary>
        public class Produto
        {
            public object mlb { get; set; }
            public string sku { get; set; }
            public int qtde { get; set; }
            public float desconto { get; set; }
            public string descricao { get; set; }
            public int sequencia { get; set; }
            public float valor_total { get; set; }
            public object variacao_id { get; set; }
            public int tarifa_venda { get; set; }
            public object tipo_anuncio { get; set; }
            public object numero_serial { get; set; }
            public float valor_unitario { get; set; }
            public string descricao_variacao { get; set; }
            public bool embalagem_presente { get; set; }

        }

        /// <summary>
        /// One payment entry; its date is kept as text, like the sale date.
        /// </summary>
        public class Pagamento
        {
            public string data { get; set; }
            public string forma { get; set; }
            public float valor { get; set; }
            public string status { get; set; }
            public int parcelas { get; set; }
            public int sequencia { get; set; }
            public string identificacao { get; set; }

        }

        /// <summary>
        /// Invoice record; only chave is used by PutVendas, which strips the CFE and NFE markers
        /// from it before saving.
        /// </summary>
        public class Faturamento
        {
            public string nf { get; set; }
            public string chave { get; set; }
            public string serie { get; set; }
            public string url_pdf { get; set; }
            public string url_xml { get; set; }

        }
    }

}
