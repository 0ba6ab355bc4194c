using System.Collections.Generic;

namespace clseCommerce.Classes.JSON
{
    public class RAPPI_Product_Envio
    {
        /// <summary>
        /// Batch envelope: type plus the list of records to send.
        /// </summary>
        public class Rootobject
        {
            public string type { get; set; }
            public List<Record> records { get; set; }
        }

        public class Record
        {
            /// <summary>
            /// Both ids are strings here even though the notes beside them say int, so any digits
            /// are sent quoted.
            /// </summary>
            public string store_id { get; set; } // C  int Número da categoria
            public string id { get; set; } // C	int ID do SKU
            public string ean { get; set; } // C	string Código EAN.
            public string gtin { get; set; } // N	string GTIN (Global Trade Item Number).
            public string name { get; set; } // M	string Nome do produto no site. É utilizado um identificador de lugar {product_name} e {quantity} para formatar o preço da camada de visualização.
            public string description { get; set; } // N	string Descrição do produto no site.
            public string brand { get; set; } // N	string Marca do produto. Recomendamos fortemente que esteja incluído.
            public string trademark { get; set; } // N	string Marca do produto para CADE. Recomendamos fortemente que esteja incluído.
            public string category_first_level { get; set; } // N	string Primeira categoria da Rappi
            public string category_second_level { get; set; } // N	string Segunda categoria da Rappi.
            /// <summary>
            /// Price is always sent; a zero value goes out when it is not set.
            /// </summary>
            public float price { get; set; } // I	number Produto SKU's padrão.
            public float? discount_price { get; set; } // N	def discounted_price
            public float? discount { get; set; } // N	def discount
            public string discount_start_at { get; set; } // N	def discount_start_at
            public string discount_end_at { get; set; } // N	def discount_end_at
            /// <summary>
            /// Stock is int, so fractional stock has to be rounded before it is assigned.
            /// </summary>
            public int stock { get; set; } // M	int Produto unidades em estoque.
            public bool is_available { get; set; } // M	bool Produto essa habilitado/desabilitado.
            public string sale_type { get; set; } // C	string Enumerate: W = units
            public string image_url { get; set; } // M	string Link da imagem de produtos.
            /// <summary>
            /// Non-nullable flags are always serialized, so an unset value is sent as false.
            /// </summary>
            public bool is_discontinued { get; set; } // M	bool SKU está deletado.
            /// <summary>
            /// Quantity pairs with unit_type; for example 500 with unit_type g means 500 grams.
            /// </summary>
            public float? quantity { get; set; } // M	number Peso do produto. Unit (g)
            public string unit_type { get; set; } // N	string Enumerate: 
                                                  //uN = unidade
                                                  //kg = quilograma
                                                  //mg = miligrama
                                                  //L = litro
                                                  //ml = mililitro
                                                  //cc = centímetro cúbico
                                                  //cm = centímetro
                                                  //mm = milímetro 
                                                  //M = metro

            public float? min_quantity_in_grams { get; set; } // N	decimal Peso mínimo do item em gramas.
            /// <summary>
            /// Together with min_quantity_in_grams it sets the weight steps; a 100 minimum with a
            /// 50 step allows 100, 150, 200 and so on.
            /// </summary>
            public float? step_quantity_in_grams { get; set; } // N	decimal Combo entre pesos./ Gramos del combo entre pesos.
            public bool age_restriction { get; set; } // N	bool Restrição de idade/ Idade restrição.
            public bool has_antismoking { get; set; } // N	bool Flag para informar que o produto possui selo anti-fumo.
            public bool requires_medical_prescription { get; set; } // N	bool Flag para inidicar que o produto requer ou não receituário médico.
            public bool identification_required { get; set; } // N	bool requer identificação do cliente para venda
            /// <summary>
            /// Declared as a string even though the note beside it says bool.
            /// </summary>
            public string topping_name { get; set; } // N	bool Nome do adicional

        }
    }
}
