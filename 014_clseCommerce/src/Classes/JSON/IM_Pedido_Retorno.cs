using System;

namespace clseCommerce.Classes.JSON
{
    /// <summary>An order's detail as iFood Mercado gives it: customer, delivery address, values and items.</summary>
    public class IM_Pedido_Retorno
    {
        public string codigo { get; set; }
        public string codigoLoja { get; set; }
        public DateTime dataHora { get; set; }
        /// <summary>True when delivered, false when the customer collects it.</summary>
        public bool entrega { get; set; }
        public double valorTotal { get; set; }
        public double valorDesconto { get; set; }
        /// <summary>The total less the discount once the unavailable items are taken out.</summary>
        public double valorCorrigido { get; set; }
        public double valorEntrega { get; set; }
        public double valorConveniencia { get; set; }
        public Cliente cliente { get; set; }
        public Endereco enderecoEntrega { get; set; }
        public Item[] items { get; set; }

        public class Cliente
        {
            public string nome { get; set; }
            public string cpf { get; set; }
            public string cnpj { get; set; }
            public string telefoneCelular { get; set; }
            public string telefoneFixo { get; set; }
        }

        public class Endereco
        {
            public string logradouro { get; set; }
            public string numero { get; set; }
            public string complemento { get; set; }
            public string bairro { get; set; }
            public string cidade { get; set; }
            public string uf { get; set; }
            public string cep { get; set; }
        }

        /// <summary>An item: its unit values, its total, and the quantity picked (quantidade3) beside the one ordered.</summary>
        public class Item
        {
            public string id { get; set; }
            public int index { get; set; }
            public string codigoBarra { get; set; }
            public string produto { get; set; }
            public double quantidade { get; set; }
            public double quantidade3 { get; set; }
            public double valor { get; set; }
            public double valorOriginal { get; set; }
            public double valorTotal { get; set; }
            public bool indisponivel { get; set; }
        }
    }
}
