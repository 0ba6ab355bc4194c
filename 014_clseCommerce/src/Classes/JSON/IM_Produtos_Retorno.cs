/*
 * Reply holding the store id, a success flag, and an error object whose only field is descricao
 * text.
 */
namespace clseCommerce.Classes.JSON
{
   public class IM_Produtos_Retorno
    {
        /* JSON.Net https://json2csharp.com/json-to-csharp */
        public int idLoja { get; set; }
        public bool success { get; set; }
        public Error error { get; set; }
       
       public class Error
        {
            public string descricao { get; set; }
        }
    }
}
