/*
 * Holds a reply that carries only an _id string.
 */
namespace clseCommerce.Classes.JSON
{
    public class ECOMPLUS_Id_Retorno
    {
        public class Id_Retorno
        {
            public string _id { get; set; }
        }
    }
}
