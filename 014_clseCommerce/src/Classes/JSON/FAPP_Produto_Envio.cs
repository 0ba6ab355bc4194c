/*
 * Outgoing product payload; price_original is nullable and can stay null, while price, a plain
 * float, always holds a number, 0 by default.
 */
namespace clseCommerce.Classes.JSON
{
    public class FAPP_Produto_Envio
    {
        public int available { get; set; }
        public string ean { get; set; }
        public float? price_original { get; set; } // valor original
        public float price { get; set; } // valor
        public string sku { get; set; } // sku do produto planilha
        public string cnpj { get; set; }
    }
}
